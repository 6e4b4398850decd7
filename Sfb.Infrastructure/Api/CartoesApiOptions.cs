namespace Sfb.Infrastructure.Api;

/// <summary>
/// Settings of the cards API client. <see cref="BaseFixa"/> (from SFB_CARDS_URL) overrides the
/// per-company address; the per-company address is built from SFB_CARDS_URL_TEMPLATE when set
/// ("{abrev}" is replaced by the company abbreviation, "{ambiente}" by "sandbox" or "api").
/// </summary>
public sealed class CartoesApiOptions
{
    private const string ModeloPadrao = "https://{ambiente}.{abrev}.cartoes.example/api/";

    public Uri? BaseFixa { get; set; }

    public string VersaoApp { get; set; } = "0.1.0";

    public static Uri Base(string abrev, bool sandbox)
    {
        var modelo = Environment.GetEnvironmentVariable("SFB_CARDS_URL_TEMPLATE") is { Length: > 0 } m ? m : ModeloPadrao;
        var url = modelo
            .Replace("{abrev}", Uri.EscapeDataString(abrev.Trim().ToLowerInvariant()), StringComparison.Ordinal)
            .Replace("{ambiente}", sandbox ? "sandbox" : "api", StringComparison.Ordinal);
        return new Uri(url.EndsWith('/') ? url : url + "/");
    }
}
