using CommunityToolkit.Mvvm.ComponentModel;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Envio numa lista de vários a escolher (com uma caixa de marcar)…</summary>
public sealed partial class EnvioSelecionavel : ObservableObject
{
    private readonly Action _alterado;

    /// <summary>
    /// The callback runs on every selection change so the owner can react to the new set of
    /// selected items.
    /// </summary>
    public EnvioSelecionavel(EnvioLivre envio, Action alterado)
    {
        _alterado = alterado;
        Envio = envio;
    }

    /// <summary>…o envio original.</summary>
    public EnvioLivre Envio { get; }

    /// <summary>Referência do envio.</summary>
    public string Referencia => Envio.Referencia;

    /// <summary>Tipo do envio.</summary>
    public string Tipo => Envio.Tipo;

    /// <summary>Número do dispositivo de origem.</summary>
    public string Dispositivo => Envio.DispositivoNumero;

    /// <summary>Nome da estação.</summary>
    public string Estacao => Envio.EstacaoNome;

    /// <summary>Quando foi enviado.</summary>
    public DateTimeOffset? EnviadoEm => Envio.EnviadoEm;

    /// <summary>Quantidade.</summary>
    public int Quant => Envio.Quant;

    /// <summary>Valor do envio.</summary>
    public double Valor => Envio.Valor;

    /// <summary>Valor não numerário.</summary>
    public double NaoNumerario => Envio.NaoNumerario;

    /// <summary>Valor a depositar.</summary>
    public double ADepositar => Envio.ADepositar;

    /// <summary>Se este envio entra na recepção.</summary>
    [ObservableProperty]
    private bool _selecionado;

    /// <summary>Assinala um envio recusado; limpa-se quando o utilizador muda a selecção.</summary>
    [ObservableProperty]
    private bool _recusado;

    partial void OnSelecionadoChanged(bool value)
    {
        // Any change, checking or unchecking, clears the refused flag.
        Recusado = false;
        // Called after Recusado is cleared, so the callback sees the cleared state. The generated
        // setter only triggers this when the value actually changes.
        _alterado();
    }
}
