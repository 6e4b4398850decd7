namespace Sfb.Infrastructure.Api;

/// <summary>
/// Settings of the API v1 client. The two server addresses are settings: the environment
/// variables SFB_API_URL (production) and SFB_API_SANDBOX_URL (sandbox; SFB_API_URL when unset)
/// point them at a server, e.g. the stand-in on this machine.
/// </summary>
public sealed class ApiV1Options
{
    private const string ProducaoPadrao = "https://api.sfb.example/api/v1/";
    private const string SandboxPadrao = "https://sandbox.sfb.example/api/v1/";

    public static string Producao =>
        Variavel("SFB_API_URL") ?? ProducaoPadrao;

    public static string Sandbox =>
        Variavel("SFB_API_SANDBOX_URL") ?? Variavel("SFB_API_URL") ?? SandboxPadrao;

    public string BaseUrl { get; set; } = Producao;

    public string VersaoApp { get; set; } = "0.1.0";

    /// <summary>The equipment model sent on activation.</summary>
    public string Modelo { get; set; } = $"{Environment.OSVersion.Platform} {Environment.MachineName}";

    private static string? Variavel(string nome) =>
        Environment.GetEnvironmentVariable(nome) is { Length: > 0 } valor ? valor : null;
}
