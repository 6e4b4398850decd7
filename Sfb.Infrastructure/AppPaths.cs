namespace Sfb.Infrastructure;

/// <summary>
/// Where the application keeps its files, under one root folder: the encrypted database and its
/// key, the two session files, the master-data cache and the deposit documents.
/// </summary>
public sealed class AppPaths
{
    public AppPaths(string raiz) => Raiz = Path.GetFullPath(raiz);

    /// <summary>%LocalAppData%/SFB, or the folder named by the environment variable SFB_DATA_DIR.</summary>
    public static string RaizPadrao =>
        Environment.GetEnvironmentVariable("SFB_DATA_DIR") is { Length: > 0 } caminho
            ? caminho
            : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SFB");

    public string Raiz { get; }

    public string BaseDados => Path.Combine(Raiz, "sfb.db");

    public string ChaveBaseDados => Path.Combine(Raiz, "sfb.db.key");

    public string Sessao => Path.Combine(Raiz, "sessao.dat");

    public string SessaoCartoes => Path.Combine(Raiz, "sessao_cartoes.dat");

    /// <summary>The cache of <c>/dados</c>; an older plain <c>dados.json</c> beside it is removed.</summary>
    public string CacheDados => Path.Combine(Raiz, "dados.cache");

    public string Depositos => Path.Combine(Raiz, "depositos");
}
