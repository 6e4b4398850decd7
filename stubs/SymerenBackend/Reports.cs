// Stand-in for the vendor's backend: reports made from the seller's marketplace state, in the formats the
// program parses: merchant listings (frmFBADataConvert / frmFBADataImport, Shift_JIS, tab-separated),
// open listings (sku, asin), Amazon-fulfilled shipments (OrderByReport, UTF-8 tab-separated), order reports
// (UtilSymeren.getOrderByMWSReport, XML) and the FBA inventory records (FBAInventorySupply).
using System.Globalization;
using System.Text;
using System.Xml.Linq;

namespace SymerenBackend;

public static class Reports
{
    private static string Norm(string type) => (type ?? "").Trim().Trim('_').ToUpperInvariant();

    private static bool IsListingReport(string t) => t is "GET_MERCHANT_LISTINGS_DATA" or "GET_MERCHANT_LISTINGS_ALL_DATA" or "GET_FLAT_FILE_OPEN_LISTINGS_DATA";
    private static bool IsOrderReport(string t) => t is "GET_ORDER_REPORT_DATA_SHIPPING" or "GET_ORDERS_DATA" or "GET_FLAT_FILE_ORDERS_DATA";

    /// <summary>Makes the report now and returns its request id.</summary>
    public static long Request(Market m, string sellerId, string reportType, string startDate, string endDate)
    {
        var t = Norm(reportType);
        lock (m.Lock)
        {
            var dir = m.SellerDir(sellerId);
            var start = Market.ParseDate(startDate) ?? DateTime.MinValue;
            var end = Market.ParseDate(endDate) ?? DateTime.MaxValue;
            if (end.TimeOfDay == TimeSpan.Zero && end != DateTime.MaxValue) end = end.AddDays(1).AddTicks(-1);
            (byte[] body, int rows) = t switch
            {
                _ when IsListingReport(t) => Listings(m.Load<Listing>(dir, "listings.json"), t),
                "GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL" or "GET_AMAZON_FULFILLED_SHIPMENTS_DATA" =>
                    FbaShipments(m.Load<Order>(dir, "orders.json"), start, end),
                _ when IsOrderReport(t) => OrderXml(m.Load<Order>(dir, "orders.json")
                    .Where(o => o.Channel == "MFN" && o.PurchaseDate >= start && o.PurchaseDate <= end).ToList()),
                _ => throw new ArgumentException("unsupported ReportType: " + reportType),
            };
            // The report is built at once and stored as _DONE_ or _DONE_NO_DATA_, whereas Amazon's
            // report API queues a request that passes through _SUBMITTED_ and _IN_PROGRESS_ before
            // it finishes, so a caller never sees those states from this stub.
            var r = new Report { Id = m.NextId(), RequestId = m.NextId(), ReportType = reportType, CreatedAt = DateTime.Now, Rows = rows, Status = rows > 0 ? "_DONE_" : "_DONE_NO_DATA_" };
            Store(m, dir, r, body);
            return r.RequestId;
        }
    }

    private static void Store(Market m, string dir, Report r, byte[] body)
    {
        File.WriteAllBytes(Path.Combine(dir, "reports", r.Id + ".txt"), body);
        var reports = m.Load<Report>(dir, "reports.json");
        reports.Add(r);
        m.Save(dir, "reports.json", reports);
    }

    /// <summary>"status,reportId": MWS spelling (_DONE_, _DONE_NO_DATA_ without id) or SP-API spelling (DONE).</summary>
    public static string Status(Market m, string sellerId, string requestId, bool spApi)
    {
        lock (m.Lock)
        {
            var r = m.Load<Report>(m.SellerDir(sellerId), "reports.json").FirstOrDefault(x => x.RequestId.ToString(CultureInfo.InvariantCulture) == (requestId ?? "").Trim());
            if (r == null) return null;
            // Only DONE or CANCELLED come back in the SP-API spelling here; SP-API's
            // processingStatus can also be IN_QUEUE, IN_PROGRESS or FATAL.
            if (spApi) return (r.Status == "_CANCELLED_" ? "CANCELLED" : "DONE") + "," + r.Id;
            return r.Status == "_DONE_NO_DATA_" ? "_DONE_NO_DATA_," : r.Status + "," + r.Id;
        }
    }

    public static byte[] Body(Market m, string sellerId, string reportId)
    {
        lock (m.Lock)
        {
            var path = Path.Combine(m.SellerDir(sellerId), "reports", (reportId ?? "").Trim() + ".txt");
            return long.TryParse(reportId, out _) && File.Exists(path) ? File.ReadAllBytes(path) : null;
        }
    }

    /// <summary>Cancels the Amazon-fulfilled shipment report requests not yet downloaded; returns how many.</summary>
    public static int Cancel(Market m, string sellerId)
    {
        lock (m.Lock)
        {
            var dir = m.SellerDir(sellerId);
            var reports = m.Load<Report>(dir, "reports.json");
            int n = 0;
            foreach (var r in reports.Where(r => Norm(r.ReportType).StartsWith("GET_AMAZON_FULFILLED_SHIPMENTS_DATA") && r.Status is "_SUBMITTED_" or "_IN_PROGRESS_"))
            {
                r.Status = "_CANCELLED_";
                n++;
            }
            m.Save(dir, "reports.json", reports);
            return n;
        }
    }

    // ---------------------------------------------------------------- scheduled order reports

    public static string ManageSchedule(Market m, string sellerId, string reportType, string interval)
    {
        lock (m.Lock)
        {
            var dir = m.SellerDir(sellerId);
            var list = m.Load<Schedule>(dir, "schedules.json");
            list.RemoveAll(s => Norm(s.ReportType) == Norm(reportType));
            bool never = string.IsNullOrEmpty(interval) || Norm(interval) == "NEVER";
            if (!never) list.Add(new Schedule { ReportType = reportType, Interval = interval, SetAt = DateTime.Now });
            m.Save(dir, "schedules.json", list);
            return never ? "0" : "1";
        }
    }

    /// <summary>While an order report is scheduled, the MFN orders not yet reported go into a new scheduled report.</summary>
    private static void RunSchedules(Market m, string dir)
    {
        var schedules = m.Load<Schedule>(dir, "schedules.json");
        if (schedules.Count == 0) return;
        var orders = m.Load<Order>(dir, "orders.json");
        var fresh = orders.Where(o => o.Channel == "MFN" && !o.Reported).ToList();
        if (fresh.Count == 0) return;
        var (body, _) = OrderXml(fresh);
        foreach (var o in fresh) o.Reported = true;
        m.Save(dir, "orders.json", orders);
        Store(m, dir, new Report { Id = m.NextId(), RequestId = m.NextId(), ReportType = schedules[0].ReportType, CreatedAt = DateTime.Now, Rows = fresh.Count, Scheduled = true }, body);
    }

    /// <summary>Scheduled order reports, newest first: SP-API JSON {"id":"date"} or the MWS GetReportList XML.</summary>
    public static string OrderReportList(Market m, string sellerId, bool spApi, int pageSize, string createdSince, string createdUntil)
    {
        lock (m.Lock)
        {
            var dir = m.SellerDir(sellerId);
            // Scheduled reports are made on demand, each time this list is asked for and whatever
            // the stored interval, while Amazon makes them on the set schedule.
            RunSchedules(m, dir);
            var since = Market.ParseDate(createdSince);
            var until = Market.ParseDate(createdUntil);
            var list = m.Load<Report>(dir, "reports.json")
                .Where(r => r.Scheduled && IsOrderReport(Norm(r.ReportType)))
                .Where(r => since == null || r.CreatedAt.ToUniversalTime() >= DateTime.SpecifyKind(since.Value, DateTimeKind.Utc))
                .Where(r => until == null || r.CreatedAt.ToUniversalTime() <= DateTime.SpecifyKind(until.Value, DateTimeKind.Utc))
                .OrderByDescending(r => r.CreatedAt).Take(pageSize > 0 ? pageSize : 100).ToList();
            if (spApi)
                return "{" + string.Join(",", list.Select(r => $"\"{r.Id}\":\"{r.CreatedAt.ToUniversalTime():yyyy-MM-ddTHH:mm:ssZ}\"")) + "}";
            XNamespace ns = "http://mws.amazonaws.com/doc/2009-01-01/";
            // HasNext is always false, so a list cut off by pageSize offers no next page, unlike
            // MWS GetReportList, which sets HasNext and a NextToken when more reports remain.
            var doc = new XElement(ns + "GetReportListResponse",
                new XElement(ns + "GetReportListResult",
                    new XElement(ns + "HasNext", "false"),
                    list.Select(r => new XElement(ns + "ReportInfo",
                        new XElement(ns + "ReportId", r.Id),
                        new XElement(ns + "ReportType", r.ReportType),
                        new XElement(ns + "ReportRequestId", r.RequestId),
                        new XElement(ns + "AvailableDate", r.CreatedAt.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ss+00:00", CultureInfo.InvariantCulture)),
                        new XElement(ns + "Acknowledged", "false")))));
            return "<?xml version=\"1.0\"?>\n" + doc;
        }
    }

    /// <summary>Report counts for MWSReportCount (MWS GetReportCount XML).</summary>
    public static string Count(Market m, string sellerId)
    {
        lock (m.Lock)
        {
            var n = m.Load<Report>(m.SellerDir(sellerId), "reports.json").Count;
            XNamespace ns = "http://mws.amazonaws.com/doc/2009-01-01/";
            return new XElement(ns + "GetReportCountResponse", new XElement(ns + "GetReportCountResult", new XElement(ns + "Count", n))).ToString();
        }
    }

    // ---------------------------------------------------------------- formats

    private static (byte[], int) Listings(List<Listing> listings, string t)
    {
        var sb = new StringBuilder();
        if (t == "GET_FLAT_FILE_OPEN_LISTINGS_DATA")
        {
            sb.Append("sku\tasin\tprice\tquantity\r\n");
            foreach (var l in listings)
                sb.Append(l.Sku).Append('\t').Append(l.Asin).Append('\t').Append(Money(l.Price)).Append('\t').Append(l.Quantity?.ToString() ?? "").Append("\r\n");
            return (Market.ShiftJis.GetBytes(sb.ToString()), listings.Count);
        }
        // Active listings: merchant ones in stock and every Amazon-fulfilled one; ALL_DATA also the rest.
        var rows = t == "GET_MERCHANT_LISTINGS_ALL_DATA" ? listings : listings.Where(l => l.Channel == "AMAZON_JP" || (l.Quantity ?? 0) > 0).ToList();
        sb.Append("商品名\t出品ID\t出品者SKU\t価格\t数量\t出品日\t商品IDタイプ\tコンディション説明\tコンディション\t国外へ配送可\t迅速な配送\t商品ID\t在庫数\tフルフィルメント・チャンネル\t使用しない支払い方法\tmerchant-shipping-group\r\n");
        foreach (var l in rows)
        {
            var afn = l.Channel == "AMAZON_JP";
            sb.Append(Clean(l.Title)).Append('\t')
              .Append(l.ListingId).Append('\t')
              .Append(l.Sku).Append('\t')
              .Append(Money(l.Price)).Append('\t')
              .Append(afn ? "" : (l.Quantity ?? 0).ToString(CultureInfo.InvariantCulture)).Append('\t')
              .Append(l.OpenDate.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)).Append(" JST\t")
              .Append(l.ProductIdType == 1 || string.IsNullOrEmpty(l.ProductId) ? "1" : l.ProductIdType.ToString(CultureInfo.InvariantCulture)).Append('\t')
              .Append(Clean(l.Note)).Append('\t')
              .Append(l.Condition).Append('\t')
              .Append(l.WillShipInternationally).Append('\t')
              .Append("").Append('\t')
              .Append(l.ProductIdType == 1 || string.IsNullOrEmpty(l.ProductId) ? l.Asin : l.ProductId).Append('\t')
              .Append(afn ? "" : "0").Append('\t')
              .Append(afn ? "AMAZON_JP" : "DEFAULT").Append('\t')
              .Append(l.PaymentExclusion).Append('\t')
              .Append(l.ShipGroup).Append("\r\n");
        }
        return (Market.ShiftJis.GetBytes(sb.ToString()), rows.Count);
    }

    private static string Clean(string s) => (s ?? "").Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' ');
    private static string Money(decimal d) => d.ToString("0.##", CultureInfo.InvariantCulture);
    private static string Iso(DateTime? d) => d == null ? "" : new DateTimeOffset(DateTime.SpecifyKind(d.Value, DateTimeKind.Unspecified), TimeSpan.FromHours(9)).ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture);

    private static readonly string[] ShipmentColumns =
    {
        "amazon-order-id", "merchant-order-id", "shipment-id", "shipment-item-id", "amazon-order-item-id", "merchant-order-item-id",
        "purchase-date", "payments-date", "shipment-date", "reporting-date", "buyer-email", "buyer-name", "buyer-phone-number", "sku",
        "product-name", "quantity-shipped", "currency", "item-price", "item-tax", "shipping-price", "shipping-tax", "gift-wrap-price",
        "gift-wrap-tax", "ship-service-level", "recipient-name", "ship-address-1", "ship-address-2", "ship-address-3", "ship-city",
        "ship-state", "ship-postal-code", "ship-country", "ship-phone-number", "bill-address-1", "bill-address-2", "bill-address-3",
        "bill-city", "bill-state", "bill-postal-code", "bill-country", "item-promotion-discount", "ship-promotion-discount", "carrier",
        "tracking-number", "estimated-arrival-date", "fulfillment-center-id", "fulfillment-channel", "sales-channel",
    };

    /// <summary>Amazon-fulfilled shipments whose ship date lies in the window (tab-separated, UTF-8, LF).</summary>
    private static (byte[], int) FbaShipments(List<Order> orders, DateTime start, DateTime end)
    {
        var rows = orders.Where(o => o.Channel == "AFN" && o.ShipDate != null && o.ShipDate >= start && o.ShipDate <= end).ToList();
        var sb = new StringBuilder(string.Join("\t", ShipmentColumns)).Append('\n');
        foreach (var o in rows)
        {
            var v = new Dictionary<string, string>
            {
                ["amazon-order-id"] = o.OrderId, ["shipment-id"] = "D" + o.OrderItemId, ["shipment-item-id"] = "S" + o.OrderItemId,
                ["amazon-order-item-id"] = o.OrderItemId, ["purchase-date"] = Iso(o.PurchaseDate), ["payments-date"] = Iso(o.PaymentsDate ?? o.PurchaseDate),
                ["shipment-date"] = Iso(o.ShipDate), ["reporting-date"] = Iso(o.ShipDate), ["buyer-email"] = o.BuyerEmail, ["buyer-name"] = o.BuyerName,
                ["buyer-phone-number"] = o.BuyerPhone, ["sku"] = o.Sku, ["product-name"] = Clean(o.Title),
                ["quantity-shipped"] = (o.QuantityShipped > 0 ? o.QuantityShipped : o.Quantity).ToString(CultureInfo.InvariantCulture), ["currency"] = "JPY",
                ["item-price"] = Money(o.ItemPrice), ["item-tax"] = Money(o.ItemTax), ["shipping-price"] = Money(o.ShippingPrice), ["shipping-tax"] = Money(o.ShippingTax),
                ["gift-wrap-price"] = "0", ["gift-wrap-tax"] = "0", ["ship-service-level"] = o.ServiceLevel, ["recipient-name"] = o.RecipientName,
                ["ship-address-1"] = o.Address1, ["ship-address-2"] = o.Address2, ["ship-address-3"] = o.Address3, ["ship-city"] = o.City,
                ["ship-state"] = o.State, ["ship-postal-code"] = o.PostalCode, ["ship-country"] = o.Country, ["ship-phone-number"] = o.Phone,
                ["item-promotion-discount"] = "", ["ship-promotion-discount"] = "", ["carrier"] = o.Carrier, ["tracking-number"] = o.TrackingNumber,
                ["fulfillment-center-id"] = o.FulfillmentCenterId, ["fulfillment-channel"] = "AFN", ["sales-channel"] = "Amazon.co.jp",
            };
            sb.Append(string.Join("\t", ShipmentColumns.Select(c => v.TryGetValue(c, out var s) ? Clean(s) : ""))).Append('\n');
        }
        return (Encoding.UTF8.GetBytes(sb.ToString()), rows.Count);
    }

    /// <summary>Merchant-fulfilled orders as an order report (AmazonEnvelope / Message / OrderReport), one Message per order.</summary>
    private static (byte[], int) OrderXml(List<Order> orders)
    {
        int id = 0;
        static XElement Comp(string type, decimal amount) =>
            new("Component", new XElement("Type", type), new XElement("Amount", new XAttribute("currency", "JPY"), Money(amount)));
        var env = new XElement("AmazonEnvelope",
            new XElement("Header", new XElement("DocumentVersion", "1.01")),
            new XElement("MessageType", "OrderReport"),
            orders.GroupBy(o => o.OrderId).Select(g =>
            {
                var o = g.First();
                return new XElement("Message",
                    new XElement("MessageID", ++id),
                    new XElement("OrderReport",
                        new XElement("AmazonOrderID", o.OrderId),
                        new XElement("OrderDate", Iso(o.PurchaseDate)),
                        new XElement("OrderPostedDate", Iso(o.PaymentsDate ?? o.PurchaseDate)),
                        new XElement("BillingData",
                            new XElement("BuyerEmailAddress", o.BuyerEmail),
                            new XElement("BuyerName", o.BuyerName),
                            new XElement("BuyerPhoneNumber", o.BuyerPhone),
                            o.CodCollectibleAmount > 0 ? new XElement("CODCollectibleAmount", Money(o.CodCollectibleAmount)) : null),
                        new XElement("FulfillmentData",
                            new XElement("FulfillmentMethod", "Ship"),
                            new XElement("FulfillmentServiceLevel", o.ServiceLevel),
                            new XElement("Address",
                                new XElement("Name", o.RecipientName),
                                new XElement("AddressFieldOne", o.Address1),
                                new XElement("AddressFieldTwo", o.Address2),
                                new XElement("AddressFieldThree", o.Address3),
                                new XElement("City", o.City),
                                new XElement("StateOrRegion", o.State),
                                new XElement("PostalCode", o.PostalCode),
                                new XElement("CountryCode", o.Country),
                                new XElement("PhoneNumber", o.Phone))),
                        new XElement("IsPrime", o.IsPrime ? "true" : "false"),
                        g.Select(i => new XElement("Item",
                            new XElement("AmazonOrderItemCode", i.OrderItemId),
                            new XElement("SKU", i.Sku),
                            new XElement("Title", i.Title),
                            new XElement("Quantity", i.Quantity),
                            new XElement("ItemPrice",
                                Comp("Principal", i.ItemPrice), Comp("Shipping", i.ShippingPrice), Comp("Tax", i.ItemTax), Comp("ShippingTax", i.ShippingTax),
                                i.CodFee > 0 ? Comp("CODFee", i.CodFee) : null)))));
            }));
        var text = "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n" + env;
        return (new UTF8Encoding(false).GetBytes(text), orders.Count);
    }

    // ---------------------------------------------------------------- FBA inventory

    /// <summary>One page of FBA stock changed since the start time: records of [Int32 length][UTF-8 "in-stock TAB total TAB condition TAB asin TAB fnsku TAB sku"].</summary>
    public static (byte[] body, string nextToken) FbaInventory(Market m, string sellerId, string queryStart, string nextToken, int pageSize)
    {
        lock (m.Lock)
        {
            DateTime? since;
            int offset = 0;
            if (!string.IsNullOrEmpty(nextToken))
            {
                var parts = Encoding.UTF8.GetString(Convert.FromBase64String(nextToken)).Split('|');
                since = long.TryParse(parts[0], out var ticks) && ticks > 0 ? new DateTime(ticks) : null;
                offset = int.Parse(parts[1], CultureInfo.InvariantCulture);
            }
            else since = Market.ParseDate(queryStart);
            var all = m.Load<FbaStock>(m.SellerDir(sellerId), "fba-inventory.json")
                .Where(s => since == null || s.LastUpdated == default || s.LastUpdated >= since).OrderBy(s => s.Sku, StringComparer.Ordinal).ToList();
            var page = pageSize > 0 ? all.Skip(offset).Take(pageSize).ToList() : all;
            using var ms = new MemoryStream();
            foreach (var s in page)
            {
                var rec = Encoding.UTF8.GetBytes(string.Join("\t", s.InStock, s.Total, s.Condition, s.Asin, s.Fnsku, s.Sku));
                ms.Write(BitConverter.GetBytes(rec.Length));
                ms.Write(rec);
            }
            string next = null;
            if (pageSize > 0 && offset + pageSize < all.Count)
                next = Convert.ToBase64String(Encoding.UTF8.GetBytes((since?.Ticks ?? 0) + "|" + (offset + pageSize)));
            return (ms.ToArray(), next);
        }
    }
}
