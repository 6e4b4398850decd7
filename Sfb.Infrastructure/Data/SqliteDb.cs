using System.Data.Common;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using SQLitePCL;

namespace Sfb.Infrastructure.Data
{
    /// <summary>
    /// SQLite database of the offline ticketing application.
    /// <para>
    /// The database is SQLCipher-encrypted: every connection opens it with the key from
    /// <see cref="ChaveBaseDados"/> and <see cref="CifragemBaseDados"/> encrypts an existing
    /// plaintext file before first use. Migration runs once per process, under a lock.
    /// </para>
    /// </summary>
    public sealed class SqliteDb
    {
        private readonly AppPaths _paths;
        private readonly IClock _clock;
        private readonly Lazy<string> _chave;
        private readonly Lazy<string> _connectionString;
        /// <summary>
        /// Volatile because AbrirAsync reads it outside the lock.
        /// </summary>
        private volatile bool _migrado;

        /// <summary>
        /// The static constructor runs this once per process, before any connection is created, so
        /// the native SQLite provider is registered first.
        /// </summary>
        static SqliteDb() => Batteries_V2.Init();

        private readonly SemaphoreSlim _lock = new SemaphoreSlim(1, 1);

        public SqliteDb(AppPaths paths, IClock clock)
        {
            _paths = paths;
            _clock = clock;
            // The key is fetched on first use of the connection string or Chave, not at
            // construction.
            _chave = new Lazy<string>(() => ChaveBaseDados.Obter(paths));
            _connectionString = new Lazy<string>(() => new SqliteConnectionStringBuilder
            {
                DataSource = paths.BaseDados,
                Password = _chave.Value,
                ForeignKeys = true,
                Pooling = true,
                DefaultTimeout = 30,
            }.ToString());
        }

        public string ConnectionString => _connectionString.Value;

        /// <summary>
        /// True once an existing plaintext database has been rewritten encrypted in this execution.
        /// </summary>
        public bool CifradaNestaExecucao { get; private set; }

        /// <summary>The SQLCipher key.</summary>
        internal string Chave => _chave.Value;

        public async Task<SqliteConnection> AbrirAsync(CancellationToken ct = default)
        {
            // The first open triggers encryption and migration. Later opens skip the lock once the
            // flag is set.
            if (!_migrado)
                await MigrarAsync(ct);

            var connection = new SqliteConnection(ConnectionString);
            await connection.OpenAsync(ct);
            return connection;
        }

        public async Task MigrarAsync(CancellationToken ct = default)
        {
            await _lock.WaitAsync(ct);
            try
            {
                // A caller that waited on the lock may find another caller already finished.
                if (_migrado)
                    return;

                Directory.CreateDirectory(_paths.Raiz);

                var connectionString = ConnectionString;
                // The connection below opens with the key, so any plaintext file must be rewritten
                // encrypted before that.
                if (await CifragemBaseDados.GarantirCifradaAsync(_paths.BaseDados, Chave, ct))
                    CifradaNestaExecucao = true;

                await using var connection = new SqliteConnection(connectionString);
                await connection.OpenAsync(ct);
                await SchemaMigrator.MigrarAsync(connection, _clock.Agora.Year, ct);
                // Set only after success. An exception leaves it false, so the next open retries
                // the whole sequence.
                _migrado = true;
            }
            finally
            {
                _lock.Release();
            }
        }
    }
}
