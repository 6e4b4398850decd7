// Stand-in for the vendor's backend (UtilAzure.AZURE_DOMAIN, https://backend.example/) and its two Azure
// Functions (functions.example): the HTTP endpoints the program posts its forms to, each doing the work on
// the seller's marketplace state (Market) — feeds, reports, FBA inventory, upload statuses and results,
// scheduled reports and product look-ups.
using System.Text;
using Microsoft.AspNetCore.Http;

namespace SymerenBackend;

public static class Backend
{
    private static IResult Text(string s, int status = 200) => Results.Text(s ?? "", "text/plain; charset=utf-8", Encoding.UTF8, status);

    private static async Task<IFormCollection> Form(HttpRequest req) =>
        req.HasFormContentType ? await req.ReadFormAsync() : new FormCollection(new());

    private static string F(IFormCollection f, string name) => f.TryGetValue(name, out var v) ? v.ToString() : null;

    /// <summary>Every call names its seller; the marketplace refuses one without it.</summary>
    private static string Seller(IFormCollection f) => F(f, "SellerID") is { Length: > 0 } s ? s.Trim() : null;

    public static void Map(WebApplication app, Market market)
    {
        foreach (var prefix in new[] { "/backend.example/api/", "/functions.example/api/", "/api/" })
            app.MapPost(prefix + "{name}", (string name, HttpContext ctx) => Handle(name, ctx, market));
    }

    private static async Task<IResult> Handle(string name, HttpContext ctx, Market m)
    {
        var f = await Form(ctx.Request);
        var seller = Seller(f);
        if (seller == null) return Text("せど楽エラー: SellerID is required", 400);
        try
        {
            switch (name.ToLowerInvariant())
            {
                case "symerenfileupload":
                case "spapisymerenfileupload":
                    {
                        var file = f.Files.GetFile("UploadFileName");
                        var type = F(f, "FeedType");
                        if (file == null) return Text("せど楽エラー: UploadFileName is required", 400);
                        if (!Feeds.Types.Contains(Feeds.Normalize(type))) return Text("せど楽エラー: unsupported FeedType " + type, 400);
                        using var ms = new MemoryStream();
                        await file.CopyToAsync(ms);
                        var feed = Feeds.Submit(m, seller, type, file.FileName, ms.ToArray());
                        return Text(feed.Id.ToString());
                    }
                case "getuploadstatuses":
                case "spapigetuploadstatuses":
                    return Text(Feeds.Statuses(m, seller));
                case "getuploadresult":
                case "spapigetuploadresult":
                    {
                        var id = F(f, "FeedSubmissionId") ?? F(f, "FeedId");
                        var r = Feeds.Result(m, seller, id);
                        return r == null ? Text("せど楽エラー: no feed " + id, 404) : Text(r);
                    }
                case "getreportrequestid":
                case "spapigetreportrequestid":
                case "function1":
                    return Text(Reports.Request(m, seller, F(f, "ReportType"), F(f, "StartDate"), F(f, "EndDate")).ToString());
                case "getreportstatusid":
                case "getreportid":
                case "spapigetreportstatusid":
                    {
                        var s = Reports.Status(m, seller, F(f, "ReportRequestId"), name.StartsWith("SpApi", StringComparison.OrdinalIgnoreCase));
                        return s == null ? Text("せど楽エラー: no report request " + F(f, "ReportRequestId"), 404) : Text(s);
                    }
                case "getreport":
                case "spapigetreport":
                    {
                        var body = Reports.Body(m, seller, F(f, "ReportId"));
                        return body == null ? Text("せど楽エラー: no report " + F(f, "ReportId"), 404) : Results.Bytes(body, "application/octet-stream");
                    }
                case "cancelreport":
                case "spapicancelreport":
                    return Text(Reports.Cancel(m, seller).ToString());
                case "getreportidlist":
                    return Text(Reports.OrderReportList(m, seller, false, 0, null, null));
                case "spapigetreportidlist":
                case "spapigetreportidlistfunction":
                    return Text(Reports.OrderReportList(m, seller, true, int.TryParse(F(f, "PageSize"), out var ps) ? ps : 0, F(f, "CreatedSince"), F(f, "CreatedUntil")));
                case "getfbainventory":
                    return Results.Bytes(Reports.FbaInventory(m, seller, F(f, "QueryStartDateTime"), null, 0).body, "application/octet-stream");
                case "getfbainventorylist":
                case "spapigetfbainventory":
                    {
                        var (body, next) = Reports.FbaInventory(m, seller, F(f, "QueryStartDateTime"), F(f, "NextToken"), 50);
                        if (!string.IsNullOrEmpty(next)) ctx.Response.Headers["FbaInventory-NextToken"] = next;
                        return Results.Bytes(body, "application/octet-stream");
                    }
                case "mwsreportcount":
                    return Text(Reports.Count(m, seller));
                case "mwsmanagereport":
                case "spapimanagereport":
                    return Text(Reports.ManageSchedule(m, seller, F(f, "IdType"), F(f, "content")));
                case "mwsproduct":
                case "spapiproduct":
                    return Products.Handle(m, seller, f, name.StartsWith("SpApi", StringComparison.OrdinalIgnoreCase));
                default:
                    return Text("せど楽エラー: unknown api " + name, 404);
            }
        }
        catch (ArgumentException ex)
        {
            return Text("せど楽エラー: " + ex.Message, 400);
        }
    }
}
