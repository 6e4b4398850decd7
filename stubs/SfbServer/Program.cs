// Stand-in for Sfb's HTTP servers, which can't be had here: a small ASP.NET Core server on
// loopback that does the work of API v1 (/api/v1/: device activation, /dados with ETag,
// envios, depósitos with their files) and of the cards API (/cartoes/: devices, cards, card
// movements) from what the client sends, keeping its state in memory. The data it serves is
// given to it: activation codes, the /dados object, cards and card activation codes come
// through the /admin/ routes or a seed file (--seed file.json with "codigos", "dados",
// "cartoes_codigos" and "cartoes").
// Start: dotnet run --project stubs/SfbServer -- --urls http://127.0.0.1:5081 [--seed file.json]
// then SFB_API_URL=http://127.0.0.1:5081/api/v1/ and SFB_CARDS_URL=http://127.0.0.1:5081/cartoes/.
using SfbServer;

var app = Servidor.Criar(args);
if (args.SkipWhile(a => a != "--seed").Skip(1).FirstOrDefault() is { } seed)
    app.Services.GetRequiredService<Estado>().Semear(System.Text.Json.Nodes.JsonNode.Parse(File.ReadAllText(seed))!.AsObject());
app.Run();
