/*
 * Builds display-ready view models for the deposit list and deposit detail screens from domain
 * deposit data. LinhaDeposito wraps one summary and exposes its label, pill style and values for a
 * table row. DetalheDeposito formats the title, amount and status. At construction it also groups
 * the deposit's data, amounts, sends and any attachments into titled sections of label/value rows.
 */
using System.Globalization;

using Sfb.App.Controls;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Estado do filtro da lista — imutável: cada alteração cria um estado novo.</summary>
public sealed record FiltroDeposito(EstadoDeposito? Estado, string Nome);

/// <summary>Uma linha da tabela da lista de depósitos.</summary>
public sealed record LinhaDeposito(DepositoResumo Resumo)
{
	public string Estado => Rotulos.Estado(this.Resumo.Estado);
	public EstadoPill Pill => Rotulos.Pill(this.Resumo.Estado);
	public string Talao => this.Resumo.Numerotalao;
	public string Data => this.Resumo.Datadeposito;
	public int Envios => this.Resumo.Envios;
	public double Valor => this.Resumo.Valor;

	/// <summary>
	/// The reason is shown only for rejected deposits; a rejected deposit with a null reason also
	/// yields an empty string.
	/// </summary>
	public string Motivo => this.Resumo.Estado == EstadoDeposito.Rejeitado
		? this.Resumo.MotivoRejeicao ?? ""
		: "";
}

/// <summary>Uma linha de um grupo do detalhe do depósito (rótulo + valor).</summary>
public sealed record LinhaDetalhe(string Rotulo, string Valor);

/// <summary>Um grupo visual do detalhe do depósito (Dados, Valores, Envios, Anexos).</summary>
public sealed record SecaoDetalhe(
	string Titulo,
	IReadOnlyList<LinhaDetalhe> Linhas);

/// <summary>Detalhe de um depósito, agrupado em secções.</summary>
public sealed record DetalheDeposito(Deposito Deposito)
{
	public string Titulo
		=> string.Format(CultureInfo.CurrentCulture, Strings.DepositoTalao, this.Deposito.Resumo.Numerotalao);

	public string Valor => Formato.Kz(this.Deposito.Resumo.Valor);

	public string Estado => Rotulos.Estado(this.Deposito.Resumo.Estado);

	public EstadoPill Pill => Rotulos.Pill(this.Deposito.Resumo.Estado);

	public string Rejeicao
	{
		get
		{
			// Non-rejected deposits get an empty message, while a rejected one without a reason
			// shows a dash in the formatted text.
			if (this.Deposito.Resumo.Estado != EstadoDeposito.Rejeitado)
				return "";
			return string.Format(
				CultureInfo.CurrentCulture,
				Strings.DepositoRejeitadoMotivo,
				this.Deposito.Resumo.MotivoRejeicao ?? "—");
		}
	}

	/// <summary>
	/// The initializer uses the constructor argument, so the sections are built once and are not
	/// recomputed on later reads.
	/// </summary>
	public IReadOnlyList<SecaoDetalhe> Secoes { get; } = CriarSecoes(Deposito);

	private static List<SecaoDetalhe> CriarSecoes(Deposito d)
	{
		var dados = new List<LinhaDetalhe>
		{
			new(Strings.DepositoData, d.Resumo.Datadeposito),
			new(Strings.DepositoDepositante, d.Depositante),
			new(Strings.DepositoConta, d.Conta),
			new(Strings.DepositoEstacao, d.Estacao),
			new(Strings.DepositoOperador, d.Operador)
		};
		// Optional rows are added only when present: detail when non-empty, received and decided
		// timestamps when set.
		if (!string.IsNullOrEmpty(d.Detalhe))
			dados.Add(new LinhaDetalhe(Strings.DepositoDetalhe, d.Detalhe));
		if (d.Resumo.RecebidoEm is { } receb)
			dados.Add(new LinhaDetalhe(Strings.DepositoRecebidoEm, DataLocal(receb)));
		if (d.Resumo.DecididoEm is { } dec)
			dados.Add(new LinhaDetalhe(Strings.DepositoDecididoEm, DataLocal(dec)));

		var valores = new List<LinhaDetalhe>
		{
			new(Strings.DepositoTotalEnvios, Formato.Kz(d.TotalEnvios)),
			new(Strings.DepositoNaoNumerario, Formato.Kz(d.NaoNumerario))
		};
		// The four-space prefix indents each per-form breakdown under the non-cash total, in the
		// collection's enumeration order.
		valores.AddRange(d.NaoNumerarioPorForma.Select(f
			=> new LinhaDetalhe("    " + f.Key, Formato.Kz(f.Value))));
		valores.Add(new LinhaDetalhe(Strings.DepositoADepositar, Formato.Kz(d.ADepositar)));
		valores.Add(new LinhaDetalhe(Strings.DepositoDiferenca, Formato.Kz(d.Diferenca)));

		// The sends section is always present, even with no sends; the attachments section is
		// added only when there is at least one.
		var secoes = new List<SecaoDetalhe>
		{
			new(Strings.DepositoSecaoDados, dados),
			new(Strings.DepositoSecaoValores, valores),
			new(Strings.DepositoSecaoEnvios, d.Envios
				.Select(e => new LinhaDetalhe(
					$"{e.Referencia} ({e.Tipo})",
					Formato.Kz(e.Valor)))
				.ToList())
		};
		if (d.Anexos.Count > 0)
		{
			secoes.Add(new SecaoDetalhe(
				Strings.DepositoSecaoAnexos,
				d.Anexos.Select(a => new LinhaDetalhe(a.Nome, a.Descricao)).ToList()));
		}
		return secoes;
	}

	/// <summary>
	/// The time is converted to the machine's local zone, and the invariant culture keeps the
	/// slashes and colon literal whatever the current culture.
	/// </summary>
	private static string DataLocal(DateTimeOffset data) =>
		data.ToLocalTime().ToString("dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture);
}
