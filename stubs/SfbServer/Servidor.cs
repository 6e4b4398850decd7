// Stand-in for Sfb's HTTP servers: the routes of API v1 (/api/v1/), of the cards API (/cartoes/)
// and the /admin/ routes that give the server its data (see Program.cs).
using System.Globalization;
using System.Text.Json.Nodes;
using Microsoft.AspNetCore.Http.HttpResults;
using Sfb.Infrastructure.Api;

namespace SfbServer;

public static class Servidor
{
    public const string UrlPadrao = "http://127.0.0.1:5081";

    /// <summary>The server, bound to --urls when given, else to 127.0.0.1:5081.</summary>
    public static WebApplication Criar(string[] args)
    {
        var builder = WebApplication.CreateSlimBuilder(args);
        if (string.IsNullOrEmpty(builder.Configuration["urls"]))
            builder.WebHost.UseUrls(UrlPadrao);
        builder.Services.AddSingleton<Estado>();
        builder.Logging.SetMinimumLevel(LogLevel.Warning);
        var app = builder.Build();
        var estado = app.Services.GetRequiredService<Estado>();

        // Failures marked through /admin/falhas answer before the route runs.
        app.Use(async (ctx, next) =>
        {
            var caminho = ctx.Request.Path.Value ?? "";
            var relativo = caminho.StartsWith("/api/v1/", StringComparison.Ordinal) ? caminho["/api/v1/".Length..]
                : caminho.StartsWith("/cartoes/", StringComparison.Ordinal) ? "cartoes/" + caminho["/cartoes/".Length..]
                : null;
            if (relativo is not null && estado.FalhaPara(relativo) is { } f)
            {
                if (f.RetryAfter is { } segundos)
                    ctx.Response.Headers.RetryAfter = segundos.ToString(CultureInfo.InvariantCulture);
                var corpo = relativo.StartsWith("cartoes/", StringComparison.Ordinal)
                    ? ApiV1Contrato.CartoesFalha(f.Erro, f.Codigo)
                    : ApiV1Contrato.Falha(f.Codigo, f.Erro);
                await Results.Json(corpo, statusCode: f.Status).ExecuteAsync(ctx);
                return;
            }
            await next(ctx);
        });

        MapearApiV1(app.MapGroup("/api/v1"), estado);
        MapearCartoes(app.MapGroup("/cartoes"), estado);
        MapearAdmin(app.MapGroup("/admin"), estado);
        return app;
    }

    // ── API v1 ──────────────────────────────────────────────────────────────

    private static void MapearApiV1(RouteGroupBuilder api, Estado estado)
    {
        api.MapPost("/dispositivo/ativar", (HttpContext ctx) => V1(ctx, async () =>
            estado.Ativar(await Corpo(ctx))));
        api.MapGet("/dispositivo", (HttpContext ctx) => V1(ctx, () =>
            Task.FromResult<JsonNode?>(estado.Autenticar(Token(ctx)).Json())));
        api.MapPost("/dispositivo/sair", (HttpContext ctx) => V1(ctx, () =>
        {
            estado.Autenticar(Token(ctx));
            estado.Sair(Token(ctx)!);
            return Task.FromResult<JsonNode?>(new JsonObject());
        }));

        api.MapGet("/dados", (HttpContext ctx) =>
        {
            try
            {
                estado.Autenticar(Token(ctx));
            }
            catch (FalhaApi f)
            {
                return Falha(f);
            }
            var (dados, etag) = estado.Dados();
            ctx.Response.Headers.ETag = etag;
            return ctx.Request.Headers.IfNoneMatch.ToString() == etag
                ? Results.StatusCode(StatusCodes.Status304NotModified)
                : Results.Json(ApiV1Contrato.Resposta(dados.DeepClone()));
        });

        api.MapPost("/envios/{tipo}", (HttpContext ctx, string tipo) => V1(ctx, async () =>
            estado.Enviar(estado.Autenticar(Token(ctx)), tipo, await Corpo(ctx), DateTimeOffset.Now)));
        api.MapGet("/envios/{uuid}", (HttpContext ctx, string uuid) => V1(ctx, () =>
        {
            estado.Autenticar(Token(ctx));
            return Task.FromResult<JsonNode?>(estado.ConsultarEnvio(uuid));
        }));

        api.MapGet("/depositos/envios", (HttpContext ctx) => V1(ctx, () =>
            Task.FromResult<JsonNode?>(estado.EnviosLivres(estado.Autenticar(Token(ctx))))));
        api.MapPost("/depositos", (HttpContext ctx) => V1(ctx, async () =>
        {
            var d = estado.Autenticar(Token(ctx));
            if (!ctx.Request.HasFormContentType)
                throw new FalhaApi(415, "dados_invalidos", "O depósito vai em multipart/form-data.");
            var form = await ctx.Request.ReadFormAsync();
            string Campo(string nome) => form[nome].ToString().Trim();
            var anexos = new List<(string, string, long)>();
            for (int i = 0; form.Files[$"anexos[{i}][ficheiro]"] is { } anexo; i++)
                anexos.Add((anexo.FileName, Campo($"anexos[{i}][descricao]"), anexo.Length));
            var comprovativo = form.Files["comprovativo"];
            return estado.Depositar(d, new Estado.NovoDeposito(
                Campo("uuid"),
                int.TryParse(Campo("user_id"), CultureInfo.InvariantCulture, out var user) ? user : 0,
                int.TryParse(Campo("conta_id"), CultureInfo.InvariantCulture, out var conta) ? conta : 0,
                [.. form["envios[]"].Select(e => int.TryParse(e, CultureInfo.InvariantCulture, out var id) ? id : 0)],
                double.TryParse(Campo("valor"), NumberStyles.Float, CultureInfo.InvariantCulture, out var valor) ? valor : null,
                Campo("datadeposito"), Campo("numerotalao"), Campo("depositante"),
                form.ContainsKey("detalhe") ? Campo("detalhe") : null,
                comprovativo is null || comprovativo.Length == 0 ? null : (comprovativo.FileName, comprovativo.Length),
                anexos), DateTimeOffset.Now);
        }));
        api.MapGet("/depositos", (HttpContext ctx) => V1(ctx, () =>
        {
            var d = estado.Autenticar(Token(ctx));
            var filtro = ctx.Request.Query["estado"].ToString();
            return Task.FromResult<JsonNode?>(estado.Depositos(d, filtro.Length == 0 ? null : filtro));
        }));
        api.MapGet("/depositos/{uuid}", (HttpContext ctx, string uuid) => V1(ctx, () =>
            Task.FromResult<JsonNode?>(estado.ConsultarDeposito(estado.Autenticar(Token(ctx)), uuid))));
    }

    /// <summary>Runs the route and writes its envelope (the routes are plain request delegates).</summary>
    private static async Task V1(HttpContext ctx, Func<Task<JsonNode?>> trabalho)
    {
        IResult resultado;
        try
        {
            resultado = Results.Json(ApiV1Contrato.Resposta(await trabalho()));
        }
        catch (FalhaApi f)
        {
            resultado = Falha(f);
        }
        await resultado.ExecuteAsync(ctx);
    }

    private static IResult Falha(FalhaApi f) =>
        Results.Json(ApiV1Contrato.Falha(f.Codigo, f.Erro, f.Detalhes), statusCode: f.Status);

    // ── Cards API ───────────────────────────────────────────────────────────

    private static void MapearCartoes(RouteGroupBuilder api, Estado estado)
    {
        api.MapPost("/devices/activate", (HttpContext ctx) => Cartoes(ctx, async () => estado.AtivarCartoes(await Corpo(ctx))));
        api.MapGet("/devices/me", (HttpContext ctx) => Cartoes(ctx, () =>
            Task.FromResult<JsonNode?>(estado.AutenticarCartoes(Token(ctx)).Json())));
        api.MapPost("/devices/logout", (HttpContext ctx) => Cartoes(ctx, () =>
        {
            estado.AutenticarCartoes(Token(ctx));
            estado.SairCartoes(Token(ctx)!);
            return Task.FromResult<JsonNode?>(null);
        }));
        api.MapGet("/cards", (HttpContext ctx) => Cartoes(ctx, () =>
        {
            estado.AutenticarCartoes(Token(ctx));
            return Task.FromResult<JsonNode?>(estado.Cartoes());
        }));
        api.MapPost("/cards/login", (HttpContext ctx) => Cartoes(ctx, async () =>
        {
            estado.AutenticarCartoes(Token(ctx));
            return estado.EntrarCartao(await Corpo(ctx));
        }));
        api.MapGet("/cardmovements/card/{id:int}", (HttpContext ctx, int id) => Cartoes(ctx, () =>
        {
            estado.AutenticarCartoes(Token(ctx));
            return Task.FromResult<JsonNode?>(estado.Movimentos(id));
        }));
        api.MapPost("/cardmovements", (HttpContext ctx) => Cartoes(ctx, async () =>
        {
            estado.AutenticarCartoes(Token(ctx));
            return estado.Movimentar(await Corpo(ctx), DateTimeOffset.Now);
        }));
    }

    private static async Task Cartoes(HttpContext ctx, Func<Task<JsonNode?>> trabalho)
    {
        IResult resultado;
        try
        {
            resultado = Results.Json(ApiV1Contrato.CartoesResposta(await trabalho()));
        }
        catch (FalhaApi f)
        {
            // Only a blocked device names its code; the rest answer with the message.
            resultado = Results.Json(ApiV1Contrato.CartoesFalha(f.Erro, f.Codigo == "device_inactive" ? f.Codigo : null),
                statusCode: f.Status);
        }
        await resultado.ExecuteAsync(ctx);
    }

    // ── Admin: the data the server is given ────────────────────────────────

    private static void MapearAdmin(RouteGroupBuilder admin, Estado estado)
    {
        admin.MapPost("/semear", A(async ctx => { estado.Semear(await Corpo(ctx)); return Results.NoContent(); }));
        admin.MapPost("/codigos", A(async ctx => { estado.AdicionarCodigo(await Corpo(ctx)); return Results.NoContent(); }));
        admin.MapPut("/dados", A(async ctx => { estado.DefinirDados(await Corpo(ctx)); return Results.NoContent(); }));
        admin.MapPost("/cartoes/codigos", A(async ctx => { estado.AdicionarCodigoCartoes(await Corpo(ctx)); return Results.NoContent(); }));
        admin.MapPost("/cartoes", A(async ctx => Results.Json(estado.AdicionarCartao(await Corpo(ctx)))));
        admin.MapPost("/dispositivos/{id:int}/inativo", async (HttpContext ctx, int id) =>
        {
            estado.DefinirInativo(id, (await Corpo(ctx))["inativo"]?.GetValue<bool>() ?? true);
            return Results.NoContent();
        });
        admin.MapPost("/depositos/{uuid}/decisao", async (HttpContext ctx, string uuid) =>
        {
            var corpo = await Corpo(ctx);
            try
            {
                return Results.Json(estado.Decidir(uuid, Estado.Texto(corpo["estado"]), corpo["motivo"]?.ToString()));
            }
            catch (FalhaApi f)
            {
                return Falha(f);
            }
        });
        // {caminho: "envios/regular", status: 503, codigo, erro, retry_after, vezes}
        admin.MapPost("/falhas", A(async ctx =>
        {
            var c = await Corpo(ctx);
            estado.MarcarFalha(new FalhaMarcada(Estado.Texto(c["caminho"]), Estado.Inteiro(c["status"]),
                c["codigo"] is null ? "erro_servidor" : Estado.Texto(c["codigo"]),
                c["erro"] is null ? "Falha marcada." : Estado.Texto(c["erro"]),
                c["retry_after"] is null ? null : Estado.Inteiro(c["retry_after"]))
            { Vezes = c["vezes"] is null ? 1 : Estado.Inteiro(c["vezes"]) });
            return Results.NoContent();
        }));
    }

    // ── Helpers ─────────────────────────────────────────────────────────────

    /// <summary>Keeps an HttpContext lambda a handler whose result is written, not a bare request delegate.</summary>
    private static Delegate A(Func<HttpContext, Task<IResult>> rota) => rota;

    private static string? Token(HttpContext ctx)
    {
        var h = ctx.Request.Headers.Authorization.ToString();
        return h.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) ? h["Bearer ".Length..].Trim() : null;
    }

    private static async Task<JsonObject> Corpo(HttpContext ctx)
    {
        try
        {
            return await JsonNode.ParseAsync(ctx.Request.Body) as JsonObject ?? [];
        }
        catch (System.Text.Json.JsonException)
        {
            throw new FalhaApi(400, "pedido_invalido", "O corpo do pedido não é JSON.");
        }
    }
}
