namespace Sfb.Domain.Auth;

/// <summary>PIN que desbloqueia a página de Auditoria da sessão - de duas vias.</summary>
public static class PinAuditoria
{
    /// <summary>PIN de Auditoria só de leitura.</summary>
    public const string Leitura = "181818";

    /// <summary>PIN de Auditoria completo.</summary>
    public const string Completo = "810270";

    /// <summary>Verifica o PIN digitado e devolve o grau de acesso.</summary>
    public static AcessoAuditoria Verificar(string? pin) => pin?.Trim() switch
    {
        Leitura => AcessoAuditoria.Leitura,
        Completo => AcessoAuditoria.Completo,
        _ => AcessoAuditoria.Negado,
    };

}
