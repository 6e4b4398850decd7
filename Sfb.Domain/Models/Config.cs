namespace Sfb.Domain.Models;

/// <summary>
/// Tabela da única linha de configuração (ano actual, contadores
/// de numeração, dispositivo, contacto do suporte, impressora e
/// aparência). Os contadores de numeração avançam a cada emissão.
/// <c>Despositivo</c> guarda o valor 0/1 que o P400 lê da tabela.
/// <c>PrintNome</c> e <c>PrintEndereco</c> vão no cabeçalho do
/// talão de bagagem. <c>Tema</c> é a preferência de aparência da
/// loja; e <c>CardApiToken</c> é o token da API dos cartões
/// entregue pelo administrador (ambos guardados localmente na
/// <c>Config</c>, que fica só no cliente).
/// </summary>
public sealed record Config(
    int Id,
    int AnoActual,
    int EmpresaId,
    string SuporteContacto,
    string SuporteEmail,
    int EstacaoId,
    int NumeroBagagem,
    int NumeroExpresso,
    int NumeroRegular,
    int Despositivo,
    string PrintNome,
    string PrintEndereco,
    string DispositivoNumero = "",
    int ApiSandbox = 0,
    double CambioUsd = 1.0,
    Tema Tema = Tema.Sistema,
    int PrintLargura = 80,
    string CardApiToken = "");
