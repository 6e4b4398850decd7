// Stand-in for the vendor's backend: feed processing. An uploaded flat file (inventory loader, price and
// quantity, shipping confirmation; MWS "_X_" or SP-API "X" spelling) is parsed and applied to the seller's
// listings or orders at once; the feed keeps its status and a processing report in the Amazon flat-file
// summary form that the program reads (frmMain.setUploadError, frmMWSUploadStatus).
using System.Globalization;
using System.Text;

namespace SymerenBackend;

public static class Feeds
{
    public static string Normalize(string type) => (type ?? "").Trim().Trim('_').ToUpperInvariant();

    public static readonly string[] Types =
    {
        "POST_FLAT_FILE_INVLOADER_DATA", "POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA", "POST_FLAT_FILE_FULFILLMENT_DATA",
    };

    private sealed record RowError(int Record, string Sku, string Code, string Message);

    /// <summary>Stores and applies an uploaded feed; returns the feed (its id is the submission id).</summary>
    public static Feed Submit(Market m, string sellerId, string feedType, string fileName, byte[] content)
    {
        lock (m.Lock)
        {
            var dir = m.SellerDir(sellerId);
            var feed = new Feed
            {
                Id = m.NextId(),
                FeedType = feedType,
                FileName = fileName ?? "",
                SubmittedAt = DateTime.Now,
                Status = "_IN_PROGRESS_",
            };
            File.WriteAllBytes(Path.Combine(dir, "feeds", feed.Id + ".upload"), content);
            var text = Market.DecodeText(content);
            var errors = new List<RowError>();
            int processed;
            switch (Normalize(feedType))
            {
                case "POST_FLAT_FILE_INVLOADER_DATA":
                    processed = ApplyInventoryLoader(m, dir, text, errors);
                    break;
                case "POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA":
                    processed = ApplyPriceAndQuantity(m, dir, text, errors);
                    break;
                case "POST_FLAT_FILE_FULFILLMENT_DATA":
                    processed = ApplyFulfillment(m, dir, text, errors);
                    break;
                default:
                    throw new ArgumentException("unsupported FeedType: " + feedType);
            }
            feed.Processed = processed;
            feed.Successful = processed - errors.Select(e => e.Record).Distinct().Count();
            feed.Status = "_DONE_";
            File.WriteAllText(Path.Combine(dir, "feeds", feed.Id + ".txt"), ProcessingReport(feed, errors), new UTF8Encoding(false));
            var feeds = m.Load<Feed>(dir, "feeds.json");
            feeds.Add(feed);
            m.Save(dir, "feeds.json", feeds);
            return feed;
        }
    }

    private static string ProcessingReport(Feed feed, List<RowError> errors)
    {
        var sb = new StringBuilder();
        sb.Append("Feed Processing Summary:\n");
        sb.Append("\tNumber of records processed\t\t").Append(feed.Processed).Append('\n');
        sb.Append("\tNumber of records successful\t\t").Append(feed.Successful).Append('\n');
        sb.Append('\n');
        if (errors.Count > 0)
        {
            sb.Append("original-record-number\tsku\terror-code\terror-type\terror-message\n");
            foreach (var e in errors)
                sb.Append(e.Record).Append('\t').Append(e.Sku).Append('\t').Append(e.Code).Append("\tError\t").Append(e.Message).Append('\n');
        }
        return sb.ToString();
    }

    /// <summary>Upload statuses, newest first: "date TAB submission id TAB status" lines, status in the program's words.</summary>
    public static string Statuses(Market m, string sellerId)
    {
        lock (m.Lock)
        {
            var feeds = m.Load<Feed>(m.SellerDir(sellerId), "feeds.json");
            var lines = feeds.OrderByDescending(f => f.SubmittedAt).ThenByDescending(f => f.Id).Take(50).Select(f =>
                f.SubmittedAt.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture) + "\t" + f.Id + "\t" + f.Status switch
                {
                    "_DONE_" => "終了",
                    "_CANCELLED_" => "キャンセル",
                    "_IN_PROGRESS_" => "処理中",
                    _ => "受付",
                });
            return string.Join("\n", lines);
        }
    }

    public static string Result(Market m, string sellerId, string id)
    {
        lock (m.Lock)
        {
            var path = Path.Combine(m.SellerDir(sellerId), "feeds", (id ?? "").Trim() + ".txt");
            return long.TryParse(id, out _) && File.Exists(path) ? File.ReadAllText(path, Encoding.UTF8) : null;
        }
    }

    // ---------------------------------------------------------------- inventory loader

    private static int ApplyInventoryLoader(Market m, string dir, string text, List<RowError> errors)
    {
        var (h, rows) = Market.ParseFlatFile(text, "sku");
        if (h == null) throw new ArgumentException("no field-name row (sku ...) in the inventory file");
        var listings = m.Load<Listing>(dir, "listings.json");
        var catalog = m.Catalog();
        int n = 0;
        foreach (var (_, c) in rows)
        {
            n++;
            var sku = Market.Cell(h, c, "sku") ?? "";
            if (sku.Length == 0) { errors.Add(new(n, sku, "8058", "sku is required.")); continue; }
            var existing = listings.FirstOrDefault(l => l.Sku == sku);
            var addDelete = (Market.Cell(h, c, "add-delete") ?? "").ToLowerInvariant();
            if (addDelete is "x" or "d")
            {
                if (existing != null) listings.Remove(existing);
                continue;
            }

            var l = existing == null ? new Listing { Sku = sku } :
                System.Text.Json.JsonSerializer.Deserialize<Listing>(System.Text.Json.JsonSerializer.Serialize(existing, Market.Json), Market.Json);
            var productId = Market.Cell(h, c, "product-id") ?? "";
            if (productId.Length > 0)
            {
                var item = catalog.FirstOrDefault(i => i.Matches(productId));
                if (item == null)
                {
                    errors.Add(new(n, sku, "8541", $"The product-id value {productId} does not match any item in the catalog."));
                    continue;
                }
                l.Asin = item.Asin;
                l.Title = item.Title;
                l.ProductId = productId;
                l.ProductIdType = int.TryParse(Market.Cell(h, c, "product-id-type"), out var pt) ? pt : 1;
            }
            else if (existing == null)
            {
                errors.Add(new(n, sku, "8560", "product-id is required for a new SKU."));
                continue;
            }

            var price = Market.Cell(h, c, "price") ?? "";
            if (price.Length > 0)
            {
                if (!Market.TryNumber(price, out var p) || p <= 0)
                {
                    errors.Add(new(n, sku, "5000", $"The price value {price} is not valid."));
                    continue;
                }
                l.Price = p;
            }
            else if (existing == null)
            {
                errors.Add(new(n, sku, "5000", "price is required for a new SKU."));
                continue;
            }

            var cond = Market.Cell(h, c, "item-condition") ?? "";
            if (cond.Length > 0)
            {
                if (!int.TryParse(cond, out var ci) || ci < 1 || ci > 11)
                {
                    errors.Add(new(n, sku, "8105", $"The item-condition value {cond} is not valid."));
                    continue;
                }
                l.Condition = ci;
            }

            var channel = (Market.Cell(h, c, "fulfillment-center-id") ?? "").ToUpperInvariant();
            if (channel.Length > 0) l.Channel = channel == "DEFAULT" ? "DEFAULT" : "AMAZON_JP";
            var qty = Market.Cell(h, c, "quantity") ?? "";
            if (l.Channel == "AMAZON_JP") l.Quantity = null;
            else if (qty.Length > 0)
            {
                if (!int.TryParse(qty, out var q) || q < 0)
                {
                    errors.Add(new(n, sku, "5000", $"The quantity value {qty} is not valid."));
                    continue;
                }
                l.Quantity = q;
            }
            else if (existing == null || l.Quantity == null) l.Quantity = 0;

            l.Note = Market.Cell(h, c, "item-note") ?? l.Note;
            l.WillShipInternationally = Market.Cell(h, c, "will-ship-internationally") ?? l.WillShipInternationally;
            l.PaymentExclusion = Market.Cell(h, c, "optional-payment-type-exclusion") ?? l.PaymentExclusion;
            l.ShipGroup = Market.Cell(h, c, "merchant-shipping-group-name") ?? l.ShipGroup;
            if (Market.TryNumber(Market.Cell(h, c, "minimum-seller-allowed-price"), out var min)) l.MinPrice = min;
            if (Market.TryNumber(Market.Cell(h, c, "maximum-seller-allowed-price"), out var max)) l.MaxPrice = max;
            if (OutOfRange(l, l.Price, errors, n)) continue;
            if (existing != null) listings[listings.IndexOf(existing)] = l;
            else
            {
                l.OpenDate = DateTime.Now;
                l.ListingId = DateTime.Now.ToString("MMdd", CultureInfo.InvariantCulture) + m.NextId().ToString(CultureInfo.InvariantCulture)[^7..];
                listings.Add(l);
            }
        }
        m.Save(dir, "listings.json", listings);
        return n;
    }

    /// <summary>A price outside the listing's minimum/maximum seller-allowed price is refused.</summary>
    private static bool OutOfRange(Listing l, decimal price, List<RowError> errors, int n)
    {
        if ((l.MinPrice == null || price >= l.MinPrice) && (l.MaxPrice == null || price <= l.MaxPrice)) return false;
        errors.Add(new(n, l.Sku, "90244", $"The price {price} is outside the allowed range {l.MinPrice}-{l.MaxPrice}."));
        return true;
    }

    // ---------------------------------------------------------------- price and quantity

    private static int ApplyPriceAndQuantity(Market m, string dir, string text, List<RowError> errors)
    {
        var (h, rows) = Market.ParseFlatFile(text, "sku");
        if (h == null) throw new ArgumentException("no field-name row (sku ...) in the price file");
        var listings = m.Load<Listing>(dir, "listings.json");
        int n = 0;
        foreach (var (_, c) in rows)
        {
            n++;
            var sku = Market.Cell(h, c, "sku") ?? "";
            var l = listings.FirstOrDefault(x => x.Sku == sku);
            if (l == null) { errors.Add(new(n, sku, "13013", $"The SKU {sku} does not exist.")); continue; }
            var currency = Market.Cell(h, c, "currency") ?? "";
            if (currency.Length > 0 && currency != "JPY") { errors.Add(new(n, sku, "5000", $"The currency value {currency} is not valid.")); continue; }
            var price = Market.Cell(h, c, "price") ?? "";
            var qty = Market.Cell(h, c, "quantity") ?? "";
            decimal p = 0;
            int q = 0;
            if (price.Length > 0 && (!Market.TryNumber(price, out p) || p <= 0)) { errors.Add(new(n, sku, "5000", $"The price value {price} is not valid.")); continue; }
            if (qty.Length > 0 && (!int.TryParse(qty, out q) || q < 0)) { errors.Add(new(n, sku, "5000", $"The quantity value {qty} is not valid.")); continue; }
            if (price.Length > 0 && OutOfRange(l, p, errors, n)) continue;
            if (price.Length > 0) l.Price = p;
            if (qty.Length > 0 && l.Channel != "AMAZON_JP") l.Quantity = q;
        }
        m.Save(dir, "listings.json", listings);
        return n;
    }

    // ---------------------------------------------------------------- shipping confirmation

    private static int ApplyFulfillment(Market m, string dir, string text, List<RowError> errors)
    {
        var (h, rows) = Market.ParseFlatFile(text, "order-id");
        if (h == null) throw new ArgumentException("no field-name row (order-id ...) in the shipping file");
        var orders = m.Load<Order>(dir, "orders.json");
        int n = 0;
        foreach (var (_, c) in rows)
        {
            n++;
            var orderId = Market.Cell(h, c, "order-id") ?? "";
            var itemId = Market.Cell(h, c, "order-item-id") ?? "";
            var items = orders.Where(o => o.OrderId == orderId && (itemId.Length == 0 || o.OrderItemId == itemId)).ToList();
            if (items.Count == 0) { errors.Add(new(n, "", "18028", $"The order id {orderId} was not found.")); continue; }
            if (items.Any(o => o.Channel == "AFN")) { errors.Add(new(n, "", "18026", $"The order {orderId} is fulfilled by Amazon.")); continue; }
            var shipDate = Market.ParseDate(Market.Cell(h, c, "ship-date")) ?? DateTime.Now;
            var qtyText = Market.Cell(h, c, "quantity") ?? "";
            int? qty = int.TryParse(qtyText, out var q) ? q : null;
            if (qty != null && itemId.Length > 0 && qty > items[0].Quantity)
            {
                errors.Add(new(n, items[0].Sku, "18030", $"The quantity {qty} is more than the ordered quantity {items[0].Quantity}."));
                continue;
            }
            foreach (var o in items)
            {
                o.ShipDate = shipDate;
                var carrierName = Market.Cell(h, c, "carrier-name") ?? "";
                o.Carrier = carrierName.Length > 0 ? carrierName : Market.Cell(h, c, "carrier-code") ?? "";
                o.TrackingNumber = Market.Cell(h, c, "tracking-number") ?? "";
                o.ShipMethod = Market.Cell(h, c, "ship-method") ?? "";
                o.QuantityShipped = qty ?? o.Quantity;
            }
        }
        m.Save(dir, "orders.json", orders);
        return n;
    }
}
