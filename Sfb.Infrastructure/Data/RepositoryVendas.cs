/*
 * Records one sale. It first picks the counter column for the ticket's type. Inside one
 * transaction it then reads the configuration row, builds the ticket number from it, inserts the
 * ticket, increments that counter and, when given, inserts a train row and a berth row. An
 * exception at any step leaves the transaction uncommitted, so disposal rolls it back and nothing
 * is written.
 */
using System.Text.Json;
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;

namespace Sfb.Infrastructure.Data
{
    /// <summary>
    /// One gesture of selling: the ticket row, the counter bump and the train/berth update
    /// under the same transaction, so a failed post leaves the configuration exactly
    /// where it was.
    /// </summary>
    public sealed class RepositoryVendas : IRepositoryVendas
    {
        private SqliteDb _db;

    public RepositoryVendas(SqliteDb db)
    {
      _db = db;
    }
        public async Task<VendaRegistada> GuardarAsync(
            IBilhete bilhete,
            Comboio? comboio = null,
            Camarote? camarote = null,
            CancellationToken ct = default)
        {
            var tipo = RepositoryLocalBilhetes.TipoDe(bilhete);
            // Any type other than Regular or Expresso uses the baggage counter. The column name
            // placed into the UPDATE text comes only from this switch.
            var coluna = tipo switch
            {
                TipoBilhete.Regular => "numero_regular",
                TipoBilhete.Expresso => "numero_expresso",
                _ => "numero_bagagem",
            };

            await using var connection = await _db.AbrirAsync(ct);
            await using var tx = connection.BeginTransaction();

            var config = await RepositoryConfigs.LerAsync(connection, tx, ct)
                ?? throw new InvalidOperationException("configs row missing");

            // The number is built from the counter as it was read, before the UPDATE below raises
            // it by one, so the next sale uses the following value.
            var numero = NumeroBilhete.Formatar(config, tipo);

            var id = await RepositoryLocalBilhetes.InserirAsync(connection, tx, bilhete, numero, ct);

            await connection.ExecuteAsync(new CommandDefinition(
                $"UPDATE configs SET {coluna} = {coluna} + 1 WHERE id = @Id",
                new { Id = config.Id },
                tx,
                cancellationToken: ct));

            if (comboio is not null)
                await connection.ExecuteAsync(new CommandDefinition(Tabelas.Comboios.Insert, Tabelas.Comboios.Parametros(comboio), tx, cancellationToken: ct));

            if (camarote is not null)
                await connection.ExecuteAsync(new CommandDefinition(Tabelas.Camarotes.Insert, Tabelas.Camarotes.Parametros(camarote), tx, cancellationToken: ct));

            await tx.CommitAsync(ct);
            return new VendaRegistada(id, numero);
        }

    }
}
