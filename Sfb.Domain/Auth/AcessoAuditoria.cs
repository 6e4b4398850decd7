namespace Sfb.Domain.Auth;

/// <summary>O nível de acesso à auditoria de um operador.</summary>
public enum AcessoAuditoria
{
    /// <summary>Sem acesso.</summary>
    Negado,

    /// <summary>O painel da auditoria, só para ler.</summary>
    Leitura,

    /// <summary>Painel com acções.</summary>
    Completo,
}
