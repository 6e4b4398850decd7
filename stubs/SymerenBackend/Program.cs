// Stand-in for the vendor's servers of the main program (Symeren): the backend that forwards Amazon
// feeds, reports and look-ups (UtilAzure.AZURE_DOMAIN and the two Azure Functions), its web servers
// (licence file — always refused —, operation log, version files, RSS feed, notice pages, remote control,
// kill switch, mail relay) and a mail server pair (SMTP + POP3). Everything listens on 127.0.0.1 only and
// works from the data folder (the seller's marketplace state, uploaded feeds, reports, mails).
//
// Start (from the repository root):
//   dotnet build stubs/SymerenBackend -v q
//   dotnet stubs/SymerenBackend/bin/Debug/net10.0/SymerenBackend.dll --data /tmp/symeren-data
//   (or: dotnet run --project stubs/SymerenBackend -- --data /tmp/symeren-data)
// Options (all optional):
//   --urls http://127.0.0.1:5091   HTTP port of the backend and web servers (default)
//   --data DIR                     data folder (default: ./symeren-data under the current directory)
//   --smtp-port 2525               SMTP stand-in (default 2525; 0 = off)
//   --pop3-port 1110               POP3 stand-in (default 1110; 0 = off)
// Mail: a mail sent over SMTP to x@y is stored in DIR/mail/x@y/*.eml and read back over POP3 by logging in
// as x@y (or as x). Any password is accepted; no TLS; line endings are kept byte for byte.
// The program reaches this server through its appSettings key VendorServer (srk.exe.config, from
// Symeren/App.config; empty = the hosts as written): with value http://127.0.0.1:5091/ every
// vendor URL https://<host>/<path> becomes http://127.0.0.1:5091/<host>/<path>.
// Marketplace data (filled by a run or a test): DIR/market/catalog.json and DIR/market/<SellerID>/*.json,
// see Market.cs. Web files: DIR/web/<host>/<path>, else the seed in web/ beside this file.
using SymerenBackend;

var builder = WebApplication.CreateBuilder(args);
if (string.IsNullOrEmpty(builder.Configuration["urls"]) && string.IsNullOrEmpty(Environment.GetEnvironmentVariable("ASPNETCORE_URLS")))
    builder.WebHost.UseUrls("http://127.0.0.1:5091");
builder.Logging.SetMinimumLevel(LogLevel.Warning);
builder.Logging.AddFilter("SymerenBackend", LogLevel.Information);

var dataDir = Path.GetFullPath(builder.Configuration["data"] ?? Path.Combine(Directory.GetCurrentDirectory(), "symeren-data"));
Directory.CreateDirectory(dataDir);
var mailStore = new MailStore(dataDir);
builder.Services.AddSingleton(mailStore);
int smtpPort = int.TryParse(builder.Configuration["smtp-port"], out var sp) ? sp : 2525;
int pop3Port = int.TryParse(builder.Configuration["pop3-port"], out var pp) ? pp : 1110;
if (smtpPort > 0)
    builder.Services.AddHostedService(s => new SmtpServer(smtpPort, mailStore, s.GetRequiredService<ILogger<SmtpServer>>()));
if (pop3Port > 0)
    builder.Services.AddHostedService(s => new Pop3Server(pop3Port, mailStore, s.GetRequiredService<ILogger<Pop3Server>>()));

var market = new Market(dataDir);
var app = builder.Build();
// The program builds backend URLs as AZURE_DOMAIN & "/api/...": collapse the doubled slash.
app.Use((ctx, next) =>
{
    var p = ctx.Request.Path.Value ?? "";
    if (p.Contains("//")) ctx.Request.Path = System.Text.RegularExpressions.Regex.Replace(p, "/{2,}", "/");
    return next(ctx);
});
app.UseRouting();
app.MapGet("/", () => "stand-in for the vendor's backend and web servers; data: " + dataDir);
Backend.Map(app, market);
Web.Map(app, dataDir, mailStore);
app.Run();
