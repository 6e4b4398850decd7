namespace Sfb.App.ViewModels;

/// <summary>Linha do relatório de vendas faturais.</summary>
public sealed record LinhaVenda(string Numero, string Passageiro, string FormaPagamento,
    string Comboio, string Classe, double Valor, string DataViagem, string Lugar);
