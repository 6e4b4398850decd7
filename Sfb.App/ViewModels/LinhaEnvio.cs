/*
 * Wraps one queued or sent batch as a table row, turning its type and state into display labels
 * through Rotulos and showing a missing reference or error message as an empty string.
 */
using System;
using Sfb.App.Controls;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Linha da fila: um lote pendente ou enviado, com os rótulos já traduzidos.</summary>
public sealed record LinhaEnvio(EnvioPendente Lote)
{
    public string     Tipo           => Rotulos.Tipo(Lote.Tipo);
    public string     Estado         => Rotulos.Estado(Lote.Estado);
    public EstadoPill Pill           => Rotulos.Pill(Lote.Estado);
    public string     Referencia     => Lote.Referencia ?? "";
    public int        Quant          => Lote.Quant;
    public double     Valor          => Lote.Valor;
    public DateTimeOffset CriadoEm   => Lote.CriadoEm;
    public string     Mensagem       => Lote.MensagemErro ?? "";
    /// <summary>
    /// These two flags are exact opposites, so each row offers either resend or reprint, never
    /// both.
    /// </summary>
    public bool       PodeReenviar   => Lote.Estado != EstadoEnvio.Enviado;
    public bool       PodeReimprimir => Lote.Estado == EstadoEnvio.Enviado;
}
