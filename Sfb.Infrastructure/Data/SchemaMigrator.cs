using System.Collections.Concurrent;
using Dapper;
using Microsoft.Data.Sqlite;
using SQLitePCL;

namespace Sfb.Infrastructure.Data
{
    internal static class SchemaMigrator
    {
        /// <summary>
        /// Must equal the number of the last step in MigrarAsync. It serves both as the early-exit
        /// test and as the value written to user_version, so a new step needs a higher value here
        /// and a matching "versao &lt; N" block.
        /// </summary>
        public const int Versao = 7;

        /// <summary>
        /// Script for step 1. It creates every base table and inserts the lookup rows, all run as a
        /// single multi-statement command. The rows use fixed ids, so the seeded admin's
        /// privilegio_id can refer to one of them.
        /// </summary>
        private const string V1 = """
            CREATE TABLE bilheteregulares (
                id INTEGER PRIMARY KEY AUTOINCREMENT,
                numero TEXT, dataemissao TEXT, dataviagem TEXT, dataregressao TEXT, valor REAL, passageiro TEXT,
                carruagem INTEGER, lugar INTEGER, conta_id INTEGER, formapagamento TEXT, user_id INTEGER,
                comboio_id INTEGER, classe TEXT, tipo_passageiro TEXT, hora_viagem INTEGER, estacao_origem INTEGER,
                estacao_destino INTEGER, nacionalidade_id INTEGER, viagen_id INTEGER, pais TEXT,
                genero TEXT DEFAULT 'Masculino');
            CREATE TABLE bilhetexpressos (
                id INTEGER PRIMARY KEY AUTOINCREMENT,
                numero TEXT, dataemissao TEXT, dataviagem TEXT, valor REAL, passageiro TEXT, carruagem TEXT, lugar TEXT,
                conta_id INTEGER, formapagamento TEXT, user_id INTEGER, comboio_id INTEGER, classe TEXT,
                tipo_passageiro TEXT, hora_viagem INTEGER, estacao_origem INTEGER, estacao_destino INTEGER,
                nacionalidade_id INTEGER, viagen_id INTEGER, pais TEXT, genero TEXT DEFAULT 'Masculino');
            CREATE TABLE bilhetebagagems (
                id INTEGER PRIMARY KEY AUTOINCREMENT,
                numero TEXT, peso REAL, dataemissao TEXT, dataviagem TEXT, valor REAL, passageiro TEXT,
                conta_id INTEGER, formapagamento TEXT, user_id INTEGER, comboio_id INTEGER, trocosbagagen_id INTEGER,
                classe TEXT, hora_viagem INTEGER, detalhe TEXT, produto_id INTEGER, tipo_passageiro TEXT DEFAULT '');

            CREATE TABLE camarotes (id INTEGER PRIMARY KEY AUTOINCREMENT, camarote TEXT, estado INTEGER, comboio_id INTEGER);
            CREATE TABLE classesbagagens (id INTEGER PRIMARY KEY AUTOINCREMENT, classe TEXT, valor REAL);
            CREATE TABLE classesexpresso (id INTEGER PRIMARY KEY AUTOINCREMENT, classe TEXT);
            CREATE TABLE classesregular (id INTEGER PRIMARY KEY AUTOINCREMENT, classe TEXT);
            CREATE TABLE comboios (
                id INTEGER PRIMARY KEY AUTOINCREMENT, numero INTEGER, carruagem1 INTEGER, carruagem2 INTEGER,
                carruagem3 INTEGER, lugar1 INTEGER, lugar2 INTEGER, lugar3 INTEGER, tiposcombio_id INTEGER);
            CREATE TABLE contas (id INTEGER PRIMARY KEY AUTOINCREMENT, conta TEXT, numero TEXT);
            CREATE TABLE empresas (id INTEGER PRIMARY KEY AUTOINCREMENT, abrev TEXT, nome TEXT, nif TEXT, cabecalho TEXT);
            CREATE TABLE estacaos (id INTEGER PRIMARY KEY AUTOINCREMENT, estacao TEXT);
            CREATE TABLE horarios (id INTEGER PRIMARY KEY AUTOINCREMENT, hora TEXT);
            CREATE TABLE logs (id INTEGER PRIMARY KEY AUTOINCREMENT, titulo TEXT, detalhe TEXT, data TEXT);
            CREATE TABLE privilegios (id INTEGER PRIMARY KEY AUTOINCREMENT, privilegio TEXT);
            CREATE TABLE produtos (id INTEGER PRIMARY KEY AUTOINCREMENT, produto TEXT);
            CREATE TABLE tiposcomboios (
                id INTEGER PRIMARY KEY AUTOINCREMENT, nome TEXT, lugarclasse1 INTEGER, lugarclasse2 INTEGER,
                lugarclasse3 INTEGER);
            CREATE TABLE trocoexpressos (
                id INTEGER PRIMARY KEY AUTOINCREMENT, valor REAL, estacao_origem INTEGER, estacao_destino INTEGER,
                tipoexpresso_id INTEGER);
            CREATE TABLE trocosbagagens (id INTEGER PRIMARY KEY AUTOINCREMENT, troco TEXT, distancia INTEGER);
            CREATE TABLE trocospassageiros (
                id INTEGER PRIMARY KEY AUTOINCREMENT, valor REAL, estacao_origem INTEGER, estacao_destino INTEGER,
                classe_id INTEGER);
            CREATE TABLE users (
                id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT, email TEXT, password TEXT, numero INTEGER, foto TEXT,
                estado_id INTEGER, privilegio_id INTEGER);
            CREATE TABLE configs (
                id INTEGER PRIMARY KEY AUTOINCREMENT, ano_actual INTEGER, cambio_usd REAL, empresa_id INTEGER,
                suporte_contacto TEXT, suporte_email TEXT, estacao_id INTEGER, numero_bagagem INTEGER,
                numero_expresso INTEGER, numero_regular INTEGER, despositivo INTEGER, print_nome TEXT,
                print_endereco TEXT, dispositivo_numero TEXT DEFAULT '', api_sandbox INTEGER DEFAULT 0,
                tema INTEGER DEFAULT 0);

            CREATE TABLE nacionalidades (id INTEGER PRIMARY KEY, nacionalidade TEXT);
            CREATE TABLE viagens (id INTEGER PRIMARY KEY, viagen TEXT);
            -- Outbox of sales batches (POST /envios/{tipo}): a batch keeps its uuid until a 2xx answer.
            CREATE TABLE envios_pendentes (
                id INTEGER PRIMARY KEY AUTOINCREMENT,
                uuid TEXT UNIQUE NOT NULL,
                tipo TEXT NOT NULL,
                payload TEXT NOT NULL,
                estado TEXT NOT NULL DEFAULT 'pendente',
                codigo_erro TEXT,
                mensagem_erro TEXT,
                referencia TEXT,
                resposta TEXT,
                tentativas INTEGER NOT NULL DEFAULT 0,
                criado_em TEXT NOT NULL,
                enviado_em TEXT);

            INSERT INTO empresas (id, abrev, nome, nif, cabecalho) VALUES
                (1, 'cfb', 'Companhia Ferroviária do Norte E.P.', '5000000001',
                 'COMPANHIA FERROVIÁRIA DO NORTE-EP' || char(10) || 'Rua Exemplo, nº 1'),
                (2, 'cfl', 'Companhia Ferroviária do Centro E.P.', '5000000002',
                 'COMPANHIA FERROVIÁRIA DO CENTRO-EP' || char(10) || 'Rua Exemplo, nº 2'),
                (3, 'cfm', 'Companhia Ferroviária do Sul E.P.', '5000000003',
                 'COMPANHIA FERROVIÁRIA DO SUL-EP' || char(10) || 'Rua Exemplo, nº 3');
            INSERT INTO privilegios (id, privilegio) VALUES
                (1, 'Convidado'), (2, 'Bilheteiro'), (3, 'Analista'), (4, 'Gestor'), (5, 'Admin'), (6, 'SuperAdmin');
            INSERT INTO classesregular (id, classe) VALUES (1, '1ª Classe'), (2, '2ª Classe'), (3, '3ª Classe');
            INSERT INTO classesexpresso (id, classe) VALUES (1, '1ª Classe'), (2, 'Camarote');
            -- Baggage classes are not in /dados (sfbapp repository_remote_classebagagens_impl.dart).
            INSERT INTO classesbagagens (id, classe, valor) VALUES (1, 'Unica', 0.06);
            """;

        /// Default admin password, bcrypt-hashed at cost 11.
        internal const string HashAdminPadrao = "$2a$11$mOAiydnIL32MsEEnPbaEFeXNWTE7UWQ8eG2z9Lee/byL.ob3G9Z5O";

        /// <summary>
        /// anoActual is used only when step 1 runs, to fill configs.ano_actual; on an existing
        /// database it is ignored.
        /// </summary>
        public static async Task MigrarAsync(SqliteConnection connection, int anoActual, CancellationToken ct = default)
        {
            await connection.ExecuteAsync(new CommandDefinition("PRAGMA journal_mode=WAL;", cancellationToken: ct));
            // A new database file reports 0, which makes every step run.
            var versao = await connection.ExecuteScalarAsync<long>(
                new CommandDefinition("PRAGMA user_version;", cancellationToken: ct));

            // A file at this version or a higher one returns here without opening a transaction,
            // so a file with a higher version is left untouched.
            if (versao >= Versao)
                return;

            // One transaction covers all steps. If any statement throws, the transaction is
            // disposed without a commit and rolls back, including columns added by earlier steps
            // in this run.
            await using var tx = await connection.BeginTransactionAsync(ct);

            // Step 1 runs only when the version is 0. Its CREATE TABLE statements have no IF NOT
            // EXISTS, so they throw if such a table is already present.
            if (versao < 1)
            {
                await connection.ExecuteAsync(new CommandDefinition(V1, transaction: tx, cancellationToken: ct));
                // Configuration row with id 1. The three ticket counters start at 1, and
                // RepositoryVendas increments the matching one after each sale.
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    INSERT INTO configs (id, ano_actual, cambio_usd, empresa_id, suporte_contacto, suporte_email, estacao_id,
                        numero_bagagem, numero_expresso, numero_regular, despositivo, print_nome, print_endereco)
                    VALUES (1, @anoActual, 430, 1, '923000000', 'suporte@email.com', 1, 1, 1, 1, 0, '', '');
                    """,
                    new { anoActual }, transaction: tx, cancellationToken: ct));
                // Admin user with id 1 gets privilegio_id 6, the 'SuperAdmin' row seeded by V1.
                // The password column receives HashAdminPadrao as a bound parameter.
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    INSERT INTO users (id, name, email, password, numero, foto, estado_id, privilegio_id)
                    VALUES (1, 'Admin', 'admin@rail.example', @HashAdminPadrao, 1, NULL, 1, 6);
                    """,
                    new { HashAdminPadrao }, transaction: tx, cancellationToken: ct));
            }

            // Existing configs rows read the DEFAULT 80 for the new column.
            if (versao < 2)
                await connection.ExecuteAsync(new CommandDefinition(
                    "ALTER TABLE configs ADD COLUMN print_largura INTEGER DEFAULT 80;",
                    transaction: tx, cancellationToken: ct));

            // SQLite accepts ADD COLUMN with NOT NULL only when a non-null default is given, hence
            // DEFAULT 0 for falha; existing log rows read 0.
            if (versao < 3)
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    ALTER TABLE logs ADD COLUMN user_id INTEGER;
                    ALTER TABLE logs ADD COLUMN operador TEXT;
                    ALTER TABLE logs ADD COLUMN falha INTEGER NOT NULL DEFAULT 0;
                    CREATE INDEX IF NOT EXISTS idx_logs_data ON logs(data);
                    """,
                    transaction: tx, cancellationToken: ct));

            // Both new password columns are NULL for every existing user.
            if (versao < 4)
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    ALTER TABLE users ADD COLUMN password_local TEXT;
                    ALTER TABLE users ADD COLUMN password_painel TEXT;
                    """,
                    transaction: tx, cancellationToken: ct));

            // The WHERE on the old literal value makes this a no-op for any other password. On a
            // new file, step 1 has already stored the hash, so nothing changes.
            if (versao < 5)
            {
                // The seeded admin may still hold the plaintext default password; replace it with the hash.
                await connection.ExecuteAsync(new CommandDefinition(
                    "UPDATE users SET password = @HashAdminPadrao WHERE id = 1 AND password = 'adminadmin';",
                    new { HashAdminPadrao }, transaction: tx, cancellationToken: ct));
            }

            // IF NOT EXISTS lets this step pass when the table is already present.
            if (versao < 6)
            {
                // Offline deposits pending upload, with their receipt file.
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    CREATE TABLE IF NOT EXISTS depositos_pendentes (
                        id INTEGER PRIMARY KEY AUTOINCREMENT,
                        uuid TEXT UNIQUE NOT NULL,
                        payload TEXT NOT NULL,
                        comprovativo_path TEXT NOT NULL,
                        anexos TEXT DEFAULT '[]',
                        estado TEXT NOT NULL DEFAULT 'pendente',
                        codigo_erro TEXT,
                        mensagem_erro TEXT,
                        resposta TEXT,
                        criado_em TEXT NOT NULL);
                    """,
                    transaction: tx, cancellationToken: ct));
            }

            if (versao < 7)
            {
                // Card API token column (only when configs exists without it) and the card movements journal.
                var temConfigs = await connection.ExecuteScalarAsync<long>(new CommandDefinition(
                    """
                    SELECT (SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = 'configs')
                         - (SELECT COUNT(*) FROM pragma_table_info('configs') WHERE name = 'card_api_token');
                    """,
                    transaction: tx, cancellationToken: ct));

                // Only a positive result adds the column, since ADD COLUMN throws if the column
                // already exists.
                if (temConfigs > 0)
                    await connection.ExecuteAsync(new CommandDefinition(
                        "ALTER TABLE configs ADD COLUMN card_api_token TEXT DEFAULT '';",
                        transaction: tx, cancellationToken: ct));

                // The index on (tipo_bilhete, numero_bilhete) matches lookups of card movements by
                // ticket type and number.
                await connection.ExecuteAsync(new CommandDefinition(
                    """
                    CREATE TABLE IF NOT EXISTS movimentos_cartao (
                        id INTEGER PRIMARY KEY AUTOINCREMENT,
                        tipo_bilhete TEXT NOT NULL,
                        numero_bilhete TEXT NOT NULL,
                        referencia TEXT NOT NULL,
                        titular TEXT,
                        cartao_id INTEGER,
                        saldo_inicial REAL,
                        valor REAL NOT NULL,
                        saldo_final REAL,
                        user_id INTEGER,
                        data TEXT NOT NULL);
                    CREATE INDEX IF NOT EXISTS idx_movimentos_cartao_bilhete ON movimentos_cartao(tipo_bilhete, numero_bilhete);
                    """,
                    transaction: tx, cancellationToken: ct));
            }

            // The version is written inside the same transaction, so it changes only if every step
            // above succeeded.
            await connection.ExecuteAsync(new CommandDefinition($"PRAGMA user_version = {Versao};", transaction: tx, cancellationToken: ct));
            // After the commit, later calls return at the early exit.
            await tx.CommitAsync(ct);
        }
    }
}
