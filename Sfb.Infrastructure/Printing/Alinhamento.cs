using Sfb.Domain;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Alinhamento do texto dentro da largura do papel.
/// </summary>
public enum Alinhamento : byte { Esquerda, Centro, Direita }
