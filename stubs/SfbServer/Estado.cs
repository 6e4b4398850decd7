// Stand-in for Sfb's HTTP servers: the in-memory state and the rules of API v1 and the cards
// API (see Program.cs). Every change goes under one lock.
using System.Globalization;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json.Nodes;

namespace SfbServer;

/// <summary>An API failure: HTTP status and the error body of the API it belongs to.</summary>
public sealed class FalhaApi(int status, string codigo, string erro, JsonObject? detalhes = null, int? retryAfter = null)
    : Exception(erro)
{
    public int Status { get; } = status;
    public string Codigo { get; } = codigo;
    public string Erro { get; } = erro;
    public JsonObject? Detalhes { get; } = detalhes;
    public int? RetryAfter { get; } = retryAfter;
}

public sealed class Dispositivo
{
    public int Id { get; init; }
    public string Numero { get; init; } = "";
    public string Localizacao { get; init; } = "";
    public int EstacaoId { get; init; }
    public string EstacaoNome { get; init; } = "";
    public bool Inativo { get; set; }

    public JsonObject Json() => new()
    {
        ["id"] = Id, ["numero"] = Numero, ["localizacao"] = Localizacao,
        ["estacao"] = new JsonObject { ["id"] = EstacaoId, ["nome"] = EstacaoNome },
    };
}

public sealed class Envio
{
    public int Id { get; init; }
    public required string Uuid { get; init; }
    public required string Referencia { get; init; }
    public required string Tipo { get; init; }
    public required Dispositivo Dispositivo { get; init; }
    public int UserId { get; init; }
    public double Valor { get; init; }
    public int Quant { get; init; }
    public double NaoNumerario { get; init; }
    public Dictionary<string, double> NaoNumerarioPorForma { get; init; } = [];
    public DateTimeOffset EnviadoEm { get; init; }
    public string? Aviso { get; init; }

    public JsonObject Resposta()
    {
        var r = new JsonObject
        {
            ["id"] = Id, ["uuid"] = Uuid, ["referencia"] = Referencia, ["tipo"] = Tipo, ["valor"] = Valor,
            ["quant"] = Quant, ["enviado_em"] = EnviadoEm.ToString("O", CultureInfo.InvariantCulture),
            ["estacao"] = new JsonObject { ["nome"] = Dispositivo.EstacaoNome },
        };
        if (Aviso is not null)
            r["aviso"] = Aviso;
        return r;
    }

    public JsonObject Livre() => new()
    {
        ["id"] = Id, ["referencia"] = Referencia, ["tipo"] = Tipo,
        ["dispositivo"] = new JsonObject { ["numero"] = Dispositivo.Numero },
        ["estacao"] = new JsonObject { ["nome"] = Dispositivo.EstacaoNome },
        ["enviado_em"] = EnviadoEm.ToString("O", CultureInfo.InvariantCulture),
        ["quant"] = Quant, ["valor"] = Valor, ["nao_numerario"] = NaoNumerario,
        ["a_depositar"] = Math.Round(Valor - NaoNumerario, 2),
    };
}

public sealed class Deposito
{
    public int Id { get; init; }
    public required string Uuid { get; init; }
    public required Dispositivo Dispositivo { get; init; }
    public string Estado { get; set; } = "pendente";
    public string? Motivo { get; set; }
    public DateTimeOffset? DecididoEm { get; set; }
    public string Numerotalao { get; init; } = "";
    public double Valor { get; init; }
    public string Datadeposito { get; init; } = "";
    public string Depositante { get; init; } = "";
    public string? Detalhe { get; init; }
    public JsonObject Conta { get; init; } = [];
    public string Operador { get; init; } = "";
    public List<Envio> Envios { get; init; } = [];
    public List<(string Nome, string Descricao, long Tamanho)> Anexos { get; init; } = [];
    public (string Nome, long Tamanho) Comprovativo { get; init; }
    public DateTimeOffset RecebidoEm { get; init; }

    public JsonObject Json(bool repetido)
    {
        double total = Math.Round(Envios.Sum(e => e.Valor), 2);
        double naoNumerario = Math.Round(Envios.Sum(e => e.NaoNumerario), 2);
        double aDepositar = Math.Round(total - naoNumerario, 2);
        double diferenca = Math.Round(Valor - aDepositar, 2);
        var porForma = new JsonObject();
        foreach (var g in Envios.SelectMany(e => e.NaoNumerarioPorForma).GroupBy(p => p.Key))
            porForma[g.Key] = Math.Round(g.Sum(p => p.Value), 2);
        var json = new JsonObject
        {
            ["uuid"] = Uuid, ["deposito_id"] = Id, ["estado"] = Estado, ["motivo_rejeicao"] = Motivo,
            ["decidido_em"] = DecididoEm?.ToString("O", CultureInfo.InvariantCulture),
            ["numerotalao"] = Numerotalao, ["valor"] = Valor, ["datadeposito"] = Datadeposito,
            ["recebido_em"] = RecebidoEm.ToString("O", CultureInfo.InvariantCulture),
            ["envios"] = new JsonArray([.. Envios.Select(e => (JsonNode)new JsonObject
            {
                ["id"] = e.Id, ["referencia"] = e.Referencia, ["tipo"] = e.Tipo, ["valor"] = e.Valor,
            })]),
            ["conta"] = Conta.DeepClone(), ["depositante"] = Depositante, ["detalhe"] = Detalhe,
            ["estacao"] = new JsonObject { ["nome"] = Dispositivo.EstacaoNome },
            ["operador"] = new JsonObject { ["nome"] = Operador },
            ["total_envios"] = total, ["nao_numerario"] = naoNumerario, ["nao_numerario_por_forma"] = porForma,
            ["a_depositar"] = aDepositar, ["diferenca"] = diferenca,
            ["anexos"] = new JsonArray([.. Anexos.Select(a => (JsonNode)new JsonObject { ["nome"] = a.Nome, ["descricao"] = a.Descricao })]),
            ["repetido"] = repetido,
        };
        if (Math.Abs(diferenca) >= 0.005)
            json["aviso"] = "diferenca_valor";
        return json;
    }
}

public sealed class Cartao
{
    public int Id { get; init; }
    public string Numero { get; init; } = "";
    public int Pin { get; init; }
    public double Saldo { get; set; }
    public string Titular { get; init; } = "";
    public string Provincia { get; init; } = "";

    public JsonObject Json() => new()
    {
        ["id"] = Id, ["number"] = Numero, ["value"] = Saldo, ["owner"] = Titular, ["province"] = Provincia,
    };
}

public sealed record Movimento(string Referencia, int CartaoId, string Numero, double SaldoInicial, double Valor,
    double SaldoFinal, string Tipo, DateTimeOffset Data)
{
    public JsonObject Json() => new()
    {
        ["reference"] = Referencia, ["cardId"] = CartaoId, ["cardNumber"] = Numero, ["initialBalance"] = SaldoInicial,
        ["value"] = Valor, ["finalBalance"] = SaldoFinal, ["type"] = Tipo,
        ["createdAt"] = Data.ToString("O", CultureInfo.InvariantCulture),
    };
}

public sealed class DispositivoCartoes
{
    public int Id { get; init; }
    public string Nome { get; init; } = "";
    public int EstacaoId { get; init; }
    public string EstacaoNome { get; init; } = "";
    public bool Inativo { get; set; }

    public JsonObject Json() => new()
    {
        ["id"] = Id, ["name"] = Nome, ["station"] = new JsonObject { ["id"] = EstacaoId, ["name"] = EstacaoNome },
    };
}

/// <summary>A failure the server is told to give for the next requests of a path (to try the clients' retries).</summary>
public sealed record FalhaMarcada(string Caminho, int Status, string Codigo, string Erro, int? RetryAfter)
{
    public int Vezes { get; set; }
}

public sealed class Estado
{
    private static readonly TimeSpan Desfasamento = TimeSpan.FromMinutes(5);
    private static readonly string[] Tipos = ["regular", "expresso", "bagagem"];

    private readonly Lock _trinco = new();
    private readonly Dictionary<string, Dispositivo> _codigos = [];
    private readonly Dictionary<string, Dispositivo> _tokens = [];
    private readonly Dictionary<string, Envio> _envios = [];
    private readonly Dictionary<string, Deposito> _depositos = [];
    private readonly HashSet<string> _emCurso = [];
    private readonly Dictionary<string, DispositivoCartoes> _codigosCartoes = [];
    private readonly Dictionary<string, DispositivoCartoes> _tokensCartoes = [];
    private readonly List<Cartao> _cartoes = [];
    private readonly List<Movimento> _movimentos = [];
    private readonly List<FalhaMarcada> _falhas = [];
    private JsonObject _dados = [];
    private string _etag = Etag([]);
    private int _ultimoDispositivo, _ultimoEnvio, _ultimoDeposito, _ultimoMovimento;

    // ── Given data (/admin) ─────────────────────────────────────────────────

    public void Semear(JsonObject seed)
    {
        foreach (var c in (seed["codigos"] as JsonArray ?? []).OfType<JsonObject>())
            AdicionarCodigo(c);
        if (seed["dados"] is JsonObject dados)
            DefinirDados(dados);
        foreach (var c in (seed["cartoes_codigos"] as JsonArray ?? []).OfType<JsonObject>())
            AdicionarCodigoCartoes(c);
        foreach (var c in (seed["cartoes"] as JsonArray ?? []).OfType<JsonObject>())
            AdicionarCartao(c);
    }

    /// <summary><c>{codigo, dispositivo: {numero, localizacao, estacao: {id, nome}}}</c>: a code that activates that device once.</summary>
    public void AdicionarCodigo(JsonObject c)
    {
        var d = c["dispositivo"] as JsonObject ?? [];
        var estacao = d["estacao"] as JsonObject ?? [];
        lock (_trinco)
            _codigos[Texto(c["codigo"])] = new Dispositivo
            {
                Id = ++_ultimoDispositivo, Numero = Texto(d["numero"]), Localizacao = Texto(d["localizacao"]),
                EstacaoId = Inteiro(estacao["id"]), EstacaoNome = Texto(estacao["nome"]),
            };
    }

    public void DefinirDados(JsonObject dados)
    {
        lock (_trinco)
        {
            _dados = (JsonObject)dados.DeepClone();
            _etag = Etag(_dados);
        }
    }

    public void AdicionarCodigoCartoes(JsonObject c)
    {
        var d = c["device"] as JsonObject ?? [];
        var estacao = d["station"] as JsonObject ?? [];
        lock (_trinco)
            _codigosCartoes[Texto(c["code"])] = new DispositivoCartoes
            {
                Id = ++_ultimoDispositivo, Nome = Texto(d["name"]), EstacaoId = Inteiro(estacao["id"]),
                EstacaoNome = Texto(estacao["name"]),
            };
    }

    public JsonObject AdicionarCartao(JsonObject c)
    {
        lock (_trinco)
        {
            var cartao = new Cartao
            {
                Id = _cartoes.Count + 1, Numero = Texto(c["number"]), Pin = Inteiro(c["pin"]),
                Saldo = Numero(c["value"]), Titular = Texto(c["owner"]), Provincia = Texto(c["province"]),
            };
            _cartoes.Add(cartao);
            return cartao.Json();
        }
    }

    /// <summary>Blocks (or frees) a device of either API by its id.</summary>
    public void DefinirInativo(int id, bool inativo)
    {
        lock (_trinco)
        {
            foreach (var d in _tokens.Values.Concat(_codigos.Values).Where(d => d.Id == id))
                d.Inativo = inativo;
            foreach (var d in _tokensCartoes.Values.Concat(_codigosCartoes.Values).Where(d => d.Id == id))
                d.Inativo = inativo;
        }
    }

    /// <summary>The office's decision on a deposit; a rejected one frees its envios.</summary>
    public JsonObject Decidir(string uuid, string estado, string? motivo)
    {
        lock (_trinco)
        {
            if (!_depositos.TryGetValue(uuid, out var d))
                throw new FalhaApi(404, "nao_encontrado", "Depósito não encontrado.");
            d.Estado = estado == "rejeitado" ? "rejeitado" : "validado";
            d.Motivo = d.Estado == "rejeitado" ? motivo : null;
            d.DecididoEm = DateTimeOffset.Now;
            return d.Json(false);
        }
    }

    public void MarcarFalha(FalhaMarcada falha)
    {
        lock (_trinco)
            _falhas.Add(falha);
    }

    /// <summary>The failure marked for this path, if any is left.</summary>
    public FalhaMarcada? FalhaPara(string caminho)
    {
        lock (_trinco)
        {
            var f = _falhas.FirstOrDefault(f => f.Vezes > 0 && caminho.StartsWith(f.Caminho, StringComparison.Ordinal));
            if (f is not null)
                f.Vezes--;
            return f;
        }
    }

    // ── API v1 ──────────────────────────────────────────────────────────────

    public JsonObject Ativar(JsonObject pedido)
    {
        var codigo = Texto(pedido["codigo"]).Trim();
        lock (_trinco)
        {
            if (!_codigos.Remove(codigo, out var dispositivo))
                throw new FalhaApi(422, "codigo_invalido", "Código de ativação inválido ou já usado.");
            var token = NovoToken();
            _tokens[token] = dispositivo;
            return new JsonObject { ["token"] = token, ["dispositivo"] = dispositivo.Json() };
        }
    }

    public Dispositivo Autenticar(string? token)
    {
        lock (_trinco)
        {
            if (token is null || !_tokens.TryGetValue(token, out var d))
                throw new FalhaApi(401, "nao_autenticado", "Dispositivo não autenticado. Ative-o de novo.");
            if (d.Inativo)
                throw new FalhaApi(403, "dispositivo_inativo", "Este dispositivo foi desativado na administração.");
            return d;
        }
    }

    public void Sair(string token)
    {
        lock (_trinco)
            _tokens.Remove(token);
    }

    public (JsonObject Dados, string Etag) Dados()
    {
        lock (_trinco)
            return (_dados, _etag);
    }

    public JsonObject Enviar(Dispositivo d, string tipo, JsonObject lote, DateTimeOffset agora)
    {
        if (!Tipos.Contains(tipo))
            throw new FalhaApi(404, "tipo_invalido", $"Tipo de envio desconhecido: {tipo}.");
        var uuid = Texto(lote["uuid"]);
        if (uuid.Length == 0)
            throw new FalhaApi(422, "envio_invalido", "O envio não tem uuid.");

        lock (_trinco)
        {
            if (_envios.TryGetValue(uuid, out var existente))
                return existente.Resposta();
            if (!_emCurso.Add(uuid))
                throw new FalhaApi(409, "envio_em_curso", "Este envio já está a ser recebido.");
        }
        try
        {
            var itens = (lote["itens"] as JsonArray ?? []).OfType<JsonObject>().ToList();
            var erros = new JsonObject();
            if (itens.Count == 0 || itens.Count > 500)
                erros["itens"] = "Entre 1 e 500 itens.";
            if (Inteiro(lote["quant"]) != itens.Count)
                erros["quant"] = $"quant {Inteiro(lote["quant"])} com {itens.Count} itens.";
            long centimos = itens.Sum(i => (long)Math.Round(Numero(i["valor"]) * 100, MidpointRounding.AwayFromZero));
            if ((long)Math.Round(Numero(lote["valor"]) * 100, MidpointRounding.AwayFromZero) != centimos)
                erros["valor"] = $"valor {Numero(lote["valor"]).ToString(CultureInfo.InvariantCulture)} difere da soma dos itens {(centimos / 100.0).ToString(CultureInfo.InvariantCulture)}.";
            if (erros.Count > 0)
                throw new FalhaApi(422, "envio_invalido", "O envio não é válido.", erros);

            var porForma = itens
                .Where(i => !string.Equals(Texto(i["formapagamento"]), "Numerario", StringComparison.OrdinalIgnoreCase))
                .GroupBy(i => Texto(i["formapagamento"]))
                .ToDictionary(g => g.Key, g => Math.Round(g.Sum(i => Numero(i["valor"])), 2));
            bool desfasado = DateTimeOffset.TryParse(Texto(lote["fechado_em"]), CultureInfo.InvariantCulture,
                DateTimeStyles.None, out var fechado) && (fechado - agora).Duration() > Desfasamento;

            lock (_trinco)
            {
                var id = ++_ultimoEnvio;
                var envio = new Envio
                {
                    Id = id, Uuid = uuid, Tipo = tipo, Dispositivo = d, UserId = Inteiro(lote["user_id"]),
                    Referencia = $"{char.ToUpperInvariant(tipo[0])}{d.EstacaoId:D2}-{id:D6}",
                    Valor = centimos / 100.0, Quant = itens.Count, NaoNumerario = Math.Round(porForma.Values.Sum(), 2),
                    NaoNumerarioPorForma = porForma, EnviadoEm = agora, Aviso = desfasado ? "relogio_desfasado" : null,
                };
                _envios[uuid] = envio;
                return envio.Resposta();
            }
        }
        finally
        {
            lock (_trinco)
                _emCurso.Remove(uuid);
        }
    }

    /// <summary>The envio of that uuid, or an empty object when this server has none.</summary>
    public JsonObject ConsultarEnvio(string uuid)
    {
        lock (_trinco)
            return _envios.TryGetValue(uuid, out var e) ? e.Resposta() : [];
    }

    /// <summary>The station's envios not held by a deposit (a rejected deposit holds none).</summary>
    public JsonArray EnviosLivres(Dispositivo d)
    {
        lock (_trinco)
            return [.. Livres(d).Select(e => (JsonNode)e.Livre())];
    }

    private IEnumerable<Envio> Livres(Dispositivo d)
    {
        var presos = _depositos.Values.Where(x => x.Estado != "rejeitado").SelectMany(x => x.Envios).Select(e => e.Id).ToHashSet();
        return _envios.Values.Where(e => e.Dispositivo.EstacaoId == d.EstacaoId && !presos.Contains(e.Id)).OrderBy(e => e.Id);
    }

    public record NovoDeposito(string Uuid, int UserId, int ContaId, IReadOnlyList<int> Envios, double? Valor,
        string Datadeposito, string Numerotalao, string Depositante, string? Detalhe,
        (string Nome, long Tamanho)? Comprovativo, IReadOnlyList<(string Nome, string Descricao, long Tamanho)> Anexos);

    public JsonObject Depositar(Dispositivo d, NovoDeposito n, DateTimeOffset agora)
    {
        if (n.Uuid.Length == 0)
            throw new FalhaApi(422, "dados_invalidos", "O depósito não tem uuid.");
        lock (_trinco)
        {
            if (_depositos.TryGetValue(n.Uuid, out var existente))
                return existente.Json(repetido: true);
            if (!_emCurso.Add("deposito:" + n.Uuid))
                throw new FalhaApi(409, "deposito_em_curso", "Este depósito já está a ser recebido.");
        }
        try
        {
            var faltam = new List<string>();
            if (n.Envios.Count == 0) faltam.Add("envios");
            if (n.Valor is null) faltam.Add("valor");
            if (n.Datadeposito.Length == 0) faltam.Add("datadeposito");
            if (n.Numerotalao.Length == 0) faltam.Add("numerotalao");
            if (n.Depositante.Length == 0) faltam.Add("depositante");
            if (n.Comprovativo is null) faltam.Add("comprovativo");
            if (faltam.Count > 0)
                throw new FalhaApi(422, "dados_invalidos", "Faltam dados do depósito.",
                    new JsonObject { ["campos"] = new JsonArray([.. faltam.Select(f => (JsonNode)f)]) });

            lock (_trinco)
            {
                var conta = Lista("contas").FirstOrDefault(c => Inteiro(c["id"]) == n.ContaId)
                    ?? throw new FalhaApi(422, "conta_invalida", "A conta do depósito não existe.");
                var livres = Livres(d).ToDictionary(e => e.Id);
                var invalidos = n.Envios.Where(id => !livres.ContainsKey(id)).ToList();
                if (invalidos.Count > 0)
                    throw new FalhaApi(422, "envios_invalidos", "Há envios que não podem ser depositados.",
                        new JsonObject { ["envios"] = new JsonArray([.. invalidos.Select(i => (JsonNode)i)]) });
                var operador = Lista("operadores").FirstOrDefault(o => Inteiro(o["id"]) == n.UserId);

                var deposito = new Deposito
                {
                    Id = ++_ultimoDeposito, Uuid = n.Uuid, Dispositivo = d, Numerotalao = n.Numerotalao,
                    Valor = n.Valor!.Value, Datadeposito = n.Datadeposito, Depositante = n.Depositante, Detalhe = n.Detalhe,
                    Conta = new JsonObject { ["conta"] = Texto(conta["conta"]), ["numero"] = Texto(conta["numero"]) },
                    Operador = operador is null ? "" : Texto(operador["name"]),
                    Envios = [.. n.Envios.Distinct().Select(id => livres[id])], Anexos = [.. n.Anexos],
                    Comprovativo = n.Comprovativo!.Value, RecebidoEm = agora,
                };
                _depositos[n.Uuid] = deposito;
                return deposito.Json(repetido: false);
            }
        }
        finally
        {
            lock (_trinco)
                _emCurso.Remove("deposito:" + n.Uuid);
        }
    }

    public JsonArray Depositos(Dispositivo d, string? estado)
    {
        lock (_trinco)
            return [.. _depositos.Values
                .Where(x => x.Dispositivo.EstacaoId == d.EstacaoId && (estado is null || x.Estado == estado))
                .OrderByDescending(x => x.Id)
                .Select(x => (JsonNode)x.Json(false))];
    }

    public JsonObject ConsultarDeposito(Dispositivo d, string uuid)
    {
        lock (_trinco)
            return _depositos.TryGetValue(uuid, out var x) && x.Dispositivo.EstacaoId == d.EstacaoId
                ? x.Json(false)
                : throw new FalhaApi(404, "nao_encontrado", "Depósito não encontrado.");
    }

    // ── Cards API ───────────────────────────────────────────────────────────

    public JsonObject AtivarCartoes(JsonObject pedido)
    {
        lock (_trinco)
        {
            if (!_codigosCartoes.Remove(Texto(pedido["code"]).Trim(), out var d))
                throw new FalhaApi(422, "validation_error", "Validation error");
            var token = NovoToken();
            _tokensCartoes[token] = d;
            return new JsonObject { ["token"] = token, ["device"] = d.Json() };
        }
    }

    public DispositivoCartoes AutenticarCartoes(string? token)
    {
        lock (_trinco)
        {
            if (token is null || !_tokensCartoes.TryGetValue(token, out var d))
                throw new FalhaApi(401, "unauthenticated", "Unauthenticated.");
            if (d.Inativo)
                throw new FalhaApi(403, "device_inactive", "Device inactive.");
            return d;
        }
    }

    public void SairCartoes(string token)
    {
        lock (_trinco)
            _tokensCartoes.Remove(token);
    }

    public JsonArray Cartoes()
    {
        lock (_trinco)
            return [.. _cartoes.Select(c => (JsonNode)c.Json())];
    }

    public JsonObject EntrarCartao(JsonObject pedido)
    {
        lock (_trinco)
        {
            var cartao = _cartoes.FirstOrDefault(c => c.Numero == Texto(pedido["number"]).Trim())
                ?? throw new FalhaApi(404, "not_found", "Card not found.");
            if (cartao.Pin != Inteiro(pedido["pin"]))
                throw new FalhaApi(422, "pin", "Pin incorrect.");
            return cartao.Json();
        }
    }

    public JsonArray Movimentos(int cartaoId)
    {
        lock (_trinco)
            return [.. _movimentos.Where(m => m.CartaoId == cartaoId).Select(m => (JsonNode)m.Json())];
    }

    public JsonObject Movimentar(JsonObject pedido, DateTimeOffset agora)
    {
        var valor = Numero(pedido["value"]);
        var tipo = Texto(pedido["type"]);
        lock (_trinco)
        {
            var cartao = _cartoes.FirstOrDefault(c => c.Id == Inteiro(pedido["cardId"]))
                ?? throw new FalhaApi(404, "not_found", "Card not found.");
            if (valor <= 0 || tipo is not ("debit" or "credit"))
                throw new FalhaApi(422, "validation", "Validation Error.");
            if (tipo == "debit" && cartao.Saldo < valor)
                throw new FalhaApi(422, "balance", "Insufficient balance.");
            var inicial = cartao.Saldo;
            cartao.Saldo = Math.Round(inicial + (tipo == "debit" ? -valor : valor), 2);
            var movimento = new Movimento($"MV{++_ultimoMovimento:D8}", cartao.Id, cartao.Numero, inicial, valor,
                cartao.Saldo, tipo, agora);
            _movimentos.Add(movimento);
            return movimento.Json();
        }
    }

    // ── Helpers ─────────────────────────────────────────────────────────────

    private IEnumerable<JsonObject> Lista(string recurso) => (_dados[recurso] as JsonArray ?? []).OfType<JsonObject>();

    private static string NovoToken() => Convert.ToHexString(RandomNumberGenerator.GetBytes(24)).ToLowerInvariant();

    private static string Etag(JsonObject dados) =>
        "\"" + Convert.ToHexString(SHA256.HashData(Encoding.UTF8.GetBytes(dados.ToJsonString())))[..16].ToLowerInvariant() + "\"";

    public static string Texto(JsonNode? n) =>
        n is JsonValue v && v.TryGetValue(out string? s) ? s : n is null ? "" : n.ToJsonString();

    public static double Numero(JsonNode? n) =>
        n is JsonValue v && v.TryGetValue(out double d) ? d
        : double.TryParse(Texto(n), NumberStyles.Float, CultureInfo.InvariantCulture, out var t) ? t : 0;

    public static int Inteiro(JsonNode? n) => (int)Numero(n);
}
