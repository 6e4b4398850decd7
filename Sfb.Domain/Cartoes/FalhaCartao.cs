namespace Sfb.Domain.Cartoes;

/// <summary>
/// O que se passou na chamada à API dos Cartões. Separar estes grupos impede que se anule um
/// pagamento que o servidor aceitou.
/// </summary>
public enum FalhaCartao
{
    /// <summary>O servidor respondeu com um motivo explícito (PIN errado, saldo, cartão inválido…).</summary>
    Recusado,

    /// <summary>A ligação caiu antes de chegar resposta — ninguém sabe se o débito se deu.</summary>
    SemLigacao,

    /// <summary>A resposta veio mas não é reconhecida — o débito tanto pode ter-se dado como não.</summary>
    Incerto,

    /// <summary>Falta o token do dispositivo.</summary>
    SemToken,

    /// <summary>O acesso dos Cartões Externos está desactivado.</summary>
    Reativar,

    /// <summary>O cartão está bloqueado.</summary>
    Bloqueado,
}
