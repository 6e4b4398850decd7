namespace Sfb.Domain.Abstractions;

/// <summary>Totais de vendas da base local, para exibir na "Verificar envios".</summary>
public sealed record ResumoVendas(int Quant, double Valor);
