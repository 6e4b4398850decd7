namespace Sfb.App.ViewModels;

/// <summary>Um passo de um indicador de progresso.</summary>
public sealed record PassoIndicador(int Numero, string Nome, bool Feito, bool Atual);
