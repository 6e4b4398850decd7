/*
 * Sends raw printer bytes either over TCP to a configured host or to a named spooler printer, and
 * reports whether that target can be reached. EstadoAsync and ImprimirAsync both start with
 * DestinoAsync, which reads the configuration into a Destino holding a host and port, a spooler
 * name, or an error message. A non-empty address always takes precedence over the name. Network
 * connections go through LigarAsync, which limits the connect to five seconds. Connection failures
 * and timeouts become a failure state or an IOException, while cancellation by the caller still
 * propagates.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Driver RAW da impressora térmica, com a consulta de estado e a impressão em rede.
///
/// <para>O endereço configurado decide o canal:</para>
/// <list type="bullet">
///   <item><c>host</c> ou <c>host:porta</c> → RAW directamente na rede (porta 9100 por omissão);</item>
///   <item>vazio → a impressora do Spooler com o nome configurado.</item>
/// </list>
/// </summary>
public sealed class ImpressoraTermica(IRepositoryConfigs configs) : IThermalPrinter
{
    public const int PortaPadrao = 9100;

    /// <summary>
    /// Applies only to the connect in LigarAsync, not to the write in ImprimirAsync.
    /// </summary>
    private static readonly TimeSpan TimeoutRede = TimeSpan.FromSeconds(5);
    private readonly IRepositoryConfigs _configs = configs;

    public async Task<EstadoImpressora> EstadoAsync(CancellationToken ct = default)
    {
        Destino destino = await this.DestinoAsync(ct);
        if (destino.Erro is string erro)
            return new EstadoImpressora(false, erro);

        // Reachability is judged only by whether a TCP connection opens. Nothing is sent, and the
        // client is disposed at once.
        if (destino.Host is { } host)
            try
            {
                using TcpClient tcp = await LigarAsync(host, destino.Porta, ct);
                return EstadoImpressora.Ok;
            }
            catch (Exception ex) when ((ex is SocketException or OperationCanceledException) && !ct.IsCancellationRequested)
            {
                // The filter lets the caller's own cancellation through. A timeout from LigarAsync
                // surfaces as an OperationCanceledException while ct is not cancelled, so it is
                // reported here as no connection.
                return new EstadoImpressora(false, $"Impressora de rede sem ligação ({host}:{destino.Porta})");
            }

        // Nome is non-null here, because DestinoAsync returns a Destino with neither error nor
        // host only when a name was configured.
        return await Task.Run(() => SpoolerRawPrinter.Estado(destino.Nome!), ct);
    }

    public async Task ImprimirAsync(byte[] dados, string documento, CancellationToken ct = default)
    {
        Destino destino = await this.DestinoAsync(ct);
        if (destino.Erro is string erro)
            throw new IOException(erro);

        if (destino.Host is { } host)
            try
            {
                using TcpClient tcp = await LigarAsync(host, destino.Porta, ct);
                // The whole buffer is written in one call, and the using closes the socket when
                // the try block ends.
                await tcp.GetStream().WriteAsync(dados, ct);
            }
            catch (Exception ex) when ((ex is SocketException or OperationCanceledException) && !ct.IsCancellationRequested)
            {
                throw new IOException($"Impressora de rede sem ligação ({host}:{destino.Porta})", ex);
            }
        else
            await Task.Run(() => SpoolerRawPrinter.Imprimir(destino.Nome!, dados, documento), ct);
    }

    /// <summary>
    /// Lists installed printer names in default string order, as candidates for the spooler name.
    /// </summary>
    public IReadOnlyList<string> Instaladas() =>
        [.. PrinterSettings.InstalledPrinters.Cast<string>().Order()];

    private async ValueTask<Destino> DestinoAsync(CancellationToken ct)
    {
        Config? config = await _configs.LerAsync(ct);
        // A missing config and a blank address both end up as an empty string, which falls through
        // to the spooler name.
        string endereco = config?.PrintEndereco.Trim() ?? "";
        if (endereco.Length > 0)
        {
            (string Host, int Porta)? dest = Endereco(endereco);
            // An address that does not parse is an error and does not fall back to the name. For
            // example, "printer 1" is rejected because of the space.
            return dest is { } d
                ? new Destino(null, d.Host, d.Porta, null)
                : new Destino(null, null, 0, "Endereço de impressora inválido: " + endereco);
        }

        string nome = config?.PrintNome.Trim() ?? "";
        return nome.Length == 0
            ? new Destino(null, null, 0, "Nenhuma impressora configurada")
            : new Destino(nome, null, 0, null);
    }

    /// <summary><c>host:porta</c>, ou só o host (porta 9100) — nunca um nome com espaços.</summary>
    internal static (string Host, int Porta)? Endereco(string endereco)
    {
        string[] partes = endereco.Split(':');
        // Aceita-se só um único ":" — um IPv6 nu seria ambíguo com a porta.
        if (partes.Length > 2 || partes[0].Length == 0 || partes[0].Contains(' '))
            return null;
        if (partes.Length == 1)
            return (partes[0], PortaPadrao);
        // NumberStyles.None rejects signs, spaces and separators, so "+9100" fails. The range
        // check limits the port to 1–65535.
        return int.TryParse(partes[1], NumberStyles.None, CultureInfo.InvariantCulture, out int porta) && porta is > 0 and < 65536
            ? (partes[0], porta)
            : null;
    }

    private static async Task<TcpClient> LigarAsync(string host, int porta, CancellationToken ct)
    {
        // The client is created outside the try so it can be disposed on failure or timeout. On
        // success, ownership passes to the caller.
        TcpClient tcp = new();
        try
        {
            using CancellationTokenSource timeout = CancellationTokenSource.CreateLinkedTokenSource(ct);
            // The linked token fires on either the caller's cancellation or the five-second timer.
            timeout.CancelAfter(TimeoutRede);
            await tcp.ConnectAsync(host, porta, timeout.Token);
            return tcp;
        }
        catch
        {
            tcp.Dispose();
            throw;
        }
    }

    /// <param name="Nome"><c>null</c> quando o destino é por rede.</param>
    /// <param name="Host"><c>null</c> quando o destino é pelo spooler.</param>
    private sealed record Destino(string? Nome, string? Host, int Porta, string? Erro);
}
