// Stand-in for the vendor's backend: product look-ups (api/MWSProduct, api/SpApiProduct), chosen by MWSName as
// GoodsInfo.GetMWSResponseBody and UtilAzure send them, answered from the catalog (catalog.json: items and
// other sellers' offers) and the asking seller's own listings (shown as its own offers):
//   3  offers for ASINs (content: ASIN[,ASIN...], ItemCondition)      SP-API: [GetOffersResult]     MWS: GetLowestOfferListingsForASIN XML
//   11 lowest offers for SKUs (content: SKU[,SKU...])                  SP-API: [GetOffersResponse]   MWS: GetLowestOfferListingsForSKU XML
//   2  competitive pricing for SKUs, 4 for ASINs                      SP-API: [Price]               MWS: GetCompetitivePricingFor{SKU,ASIN} XML
//   6  catalog search (content: ASIN, JAN/ISBN or words)               SP-API: [Item]                MWS: ListMatchingProducts XML
using System.Globalization;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Xml.Linq;
using Microsoft.AspNetCore.Http;

namespace SymerenBackend;

public static class Products
{
    public const string MarketplaceId = "A1VC38T7YXB528";

    private static IResult Text(string s, int status = 200) => Results.Text(s, "text/plain; charset=utf-8", Encoding.UTF8, status);

    private sealed record OfferView(Offer Offer, bool Mine);

    public static IResult Handle(Market m, string seller, IFormCollection f, bool spApi)
    {
        var mwsName = int.TryParse(f["MWSName"], out var n) ? n : 0;
        var content = f["content"].ToString();
        var condition = f["ItemCondition"].ToString();
        var excludeMe = string.Equals(f["ExcludeMe"], "True", StringComparison.OrdinalIgnoreCase);
        List<CatalogItem> catalog;
        List<Listing> listings;
        lock (m.Lock)
        {
            catalog = m.Catalog();
            listings = m.Load<Listing>(m.SellerDir(seller), "listings.json");
        }
        var ids = content.Split(',', StringSplitOptions.RemoveEmptyEntries | StringSplitOptions.TrimEntries);
        return mwsName switch
        {
            3 => Text(spApi ? OffersJson(catalog, listings, seller, ids, condition, excludeMe) : OffersXml(catalog, listings, seller, ids, null, condition, excludeMe)),
            11 => Text(spApi ? SkuOffersJson(catalog, listings, seller, ids, condition, excludeMe) : OffersXml(catalog, listings, seller, null, ids, condition, excludeMe)),
            2 or 4 => Text(spApi ? PricingJson(catalog, listings, seller, ids, mwsName == 2) : PricingXml(catalog, listings, seller, ids, mwsName == 2)),
            6 => Text(spApi ? SearchJson(Search(catalog, content)) : SearchXml(Search(catalog, content))),
            _ => Text("せど楽エラー: unknown MWSName " + mwsName, 400),
        };
    }

    // ---------------------------------------------------------------- marketplace views

    private static (string cond, string sub) ConditionOf(int code) => code switch
    {
        1 => ("Used", "Mint"), 2 => ("Used", "VeryGood"), 3 => ("Used", "Good"), 4 => ("Used", "Acceptable"),
        5 => ("Collectible", "Mint"), 6 => ("Collectible", "VeryGood"), 7 => ("Collectible", "Good"), 8 => ("Collectible", "Acceptable"),
        _ => ("New", "New"),
    };

    /// <summary>Offers on an ASIN: the catalog's other sellers plus the seller's own in-stock listings, cheapest landed price first.</summary>
    private static List<OfferView> OffersOn(CatalogItem item, List<Listing> listings, string seller, string condition, bool excludeMe)
    {
        var list = item.Offers.Where(o => o.SellerId != seller).Select(o => new OfferView(o, false)).ToList();
        if (!excludeMe)
            foreach (var l in listings.Where(l => l.Asin == item.Asin && (l.Channel == "AMAZON_JP" || (l.Quantity ?? 0) > 0)))
            {
                var (c, s) = ConditionOf(l.Condition);
                list.Add(new OfferView(new Offer { SellerId = seller, Condition = c, SubCondition = s, Price = l.Price, IsFba = l.Channel == "AMAZON_JP" }, true));
            }
        if (!string.IsNullOrEmpty(condition) && !condition.Equals("Any", StringComparison.OrdinalIgnoreCase))
            list = list.Where(o => o.Offer.Condition.Equals(condition, StringComparison.OrdinalIgnoreCase)).ToList();
        return list.OrderBy(o => o.Offer.Price + o.Offer.Shipping).ThenBy(o => o.Mine).ToList();
    }

    private static List<CatalogItem> Search(List<CatalogItem> catalog, string content)
    {
        var q = (content ?? "").Trim();
        if (q.Length == 0) return new List<CatalogItem>();
        var byId = catalog.Where(i => i.Matches(q)).ToList();
        if (byId.Count > 0) return byId;
        var words = q.Split(new[] { ' ', '\u3000' }, StringSplitOptions.RemoveEmptyEntries);
        return catalog.Where(i => words.All(w => i.Title.Contains(w, StringComparison.OrdinalIgnoreCase) || i.Brand.Contains(w, StringComparison.OrdinalIgnoreCase))).Take(10).ToList();
    }

    private static JsonObject Money(decimal amount) => new() { ["CurrencyCode"] = "JPY", ["Amount"] = amount };

    // ---------------------------------------------------------------- SP-API JSON

    private static JsonObject OfferJson(OfferView v)
    {
        var o = v.Offer;
        // Every offer gets a fixed ShippingTime of 24 to 48 hours in this stub, unlike SP-API,
        // which reports each offer's own handling time.
        return new JsonObject
        {
            ["MyOffer"] = v.Mine,
            ["SubCondition"] = ToSnake(o.SubCondition),
            ["SellerId"] = o.SellerId,
            ["SellerFeedbackRating"] = new JsonObject { ["SellerPositiveFeedbackRating"] = (double)o.FeedbackRating, ["FeedbackCount"] = o.FeedbackCount },
            ["ShippingTime"] = new JsonObject { ["MinimumHours"] = 24, ["MaximumHours"] = 48 },
            ["ListingPrice"] = Money(o.Price),
            ["Points"] = new JsonObject { ["PointsNumber"] = o.Points },
            ["Shipping"] = Money(o.Shipping),
            ["IsFulfilledByAmazon"] = o.IsFba,
            ["IsBuyBoxWinner"] = o.IsBuyBoxWinner,
        };
    }

    private static string ToSnake(string s) => string.Concat((s ?? "").Select((c, i) => i > 0 && char.IsUpper(c) ? "_" + char.ToLowerInvariant(c) : char.ToLowerInvariant(c).ToString()));

    private static JsonObject OffersResult(CatalogItem item, string asin, string sku, List<OfferView> offers, string condition) => new()
    {
        ["ItemCondition"] = string.IsNullOrEmpty(condition) || condition.Equals("Any", StringComparison.OrdinalIgnoreCase) ? "New" : condition,
        ["MarketplaceID"] = MarketplaceId,
        ["ASIN"] = asin,
        ["SKU"] = sku,
        ["Status"] = item == null ? "ClientError" : "Success",
        ["Identifier"] = new JsonObject { ["MarketplaceId"] = MarketplaceId, ["ASIN"] = asin, ["SellerSKU"] = sku },
        ["Offers"] = new JsonArray(offers.Select(o => (JsonNode)OfferJson(o)).ToArray()),
    };

    private static string OffersJson(List<CatalogItem> catalog, List<Listing> listings, string seller, string[] asins, string condition, bool excludeMe)
    {
        var arr = new JsonArray();
        foreach (var asin in asins)
        {
            var item = catalog.FirstOrDefault(i => string.Equals(i.Asin, asin, StringComparison.OrdinalIgnoreCase));
            arr.Add(OffersResult(item, asin, null, item == null ? new() : OffersOn(item, listings, seller, condition, excludeMe), condition));
        }
        return arr.ToJsonString(Market.Json);
    }

    private static string SkuOffersJson(List<CatalogItem> catalog, List<Listing> listings, string seller, string[] skus, string condition, bool excludeMe)
    {
        var arr = new JsonArray();
        foreach (var sku in skus)
        {
            var l = listings.FirstOrDefault(x => x.Sku == sku);
            var item = l == null ? null : catalog.FirstOrDefault(i => i.Asin == l.Asin);
            if (l == null || item == null)
            {
                arr.Add(new JsonObject { ["Payload"] = null, ["Errors"] = new JsonArray(new JsonObject { ["Code"] = "InvalidInput", ["Message"] = sku + " is an invalid SellerSKU for marketplace " + MarketplaceId }) });
                continue;
            }
            var cond = string.IsNullOrEmpty(condition) || condition == "Any" ? ConditionOf(l.Condition).cond : condition;
            arr.Add(new JsonObject { ["Payload"] = OffersResult(item, item.Asin, sku, OffersOn(item, listings, seller, cond, excludeMe), cond), ["Errors"] = null });
        }
        return arr.ToJsonString(Market.Json);
    }

    private static JsonObject CompetitivePriceJson(string id, OfferView v, string seller) => new()
    {
        ["CompetitivePriceId"] = id,
        ["Price"] = new JsonObject
        {
            ["LandedPrice"] = Money(v.Offer.Price + v.Offer.Shipping),
            ["ListingPrice"] = Money(v.Offer.Price),
            ["Shipping"] = Money(v.Offer.Shipping),
            ["Points"] = new JsonObject { ["PointsNumber"] = v.Offer.Points },
        },
        ["condition"] = v.Offer.Condition,
        ["subcondition"] = v.Offer.SubCondition,
        ["belongsToRequester"] = v.Offer.SellerId == seller,
    };

    /// <summary>The buy box of a condition: the marked winner, else the cheapest landed offer.</summary>
    private static OfferView BuyBox(List<OfferView> offers, string condition) =>
        offers.Where(o => o.Offer.Condition == condition).OrderByDescending(o => o.Offer.IsBuyBoxWinner).ThenBy(o => o.Offer.Price + o.Offer.Shipping).FirstOrDefault();

    private static string PricingJson(List<CatalogItem> catalog, List<Listing> listings, string seller, string[] ids, bool bySku)
    {
        var arr = new JsonArray();
        foreach (var id in ids)
        {
            var l = bySku ? listings.FirstOrDefault(x => x.Sku == id) : null;
            var asin = bySku ? l?.Asin : id;
            var item = asin == null ? null : catalog.FirstOrDefault(i => string.Equals(i.Asin, asin, StringComparison.OrdinalIgnoreCase));
            if (item == null)
            {
                arr.Add(new JsonObject { ["Status"] = "ClientError", ["SellerSKU"] = bySku ? id : null, ["ASIN"] = bySku ? null : id, ["Product"] = null });
                continue;
            }
            var offers = OffersOn(item, listings, seller, null, false);
            var prices = new JsonArray();
            var newBox = BuyBox(offers, "New");
            var usedBox = BuyBox(offers, "Used");
            if (newBox != null) prices.Add(CompetitivePriceJson("1", newBox, seller));
            if (usedBox != null) prices.Add(CompetitivePriceJson("2", usedBox, seller));
            var counts = new JsonArray(new[] { "Any", "New", "Used", "Collectible" }.Select(c => (JsonNode)new JsonObject
            {
                ["Count"] = c == "Any" ? offers.Count : offers.Count(o => o.Offer.Condition == c),
                ["condition"] = c,
            }).ToArray());
            arr.Add(new JsonObject
            {
                ["Status"] = "Success",
                ["SellerSKU"] = bySku ? id : null,
                ["ASIN"] = item.Asin,
                ["Product"] = new JsonObject
                {
                    ["Identifiers"] = new JsonObject
                    {
                        ["MarketplaceASIN"] = new JsonObject { ["MarketplaceId"] = MarketplaceId, ["ASIN"] = item.Asin },
                        ["SKUIdentifier"] = new JsonObject { ["MarketplaceId"] = MarketplaceId, ["SellerId"] = seller, ["SellerSKU"] = bySku ? id : null },
                    },
                    ["CompetitivePricing"] = new JsonObject { ["CompetitivePrices"] = prices, ["NumberOfOfferListings"] = counts },
                    ["SalesRankings"] = new JsonArray(item.SalesRank == null ? Array.Empty<JsonNode>() :
                        new JsonNode[] { new JsonObject { ["ProductCategoryId"] = string.IsNullOrEmpty(item.Category) ? item.ProductGroup.ToLowerInvariant() + "_display_on_website" : item.Category, ["Rank"] = item.SalesRank } }),
                },
            });
        }
        return arr.ToJsonString(Market.Json);
    }

    private static JsonArray Values(params string[] values) =>
        new(values.Where(v => !string.IsNullOrEmpty(v)).Select(v => (JsonNode)new JsonObject { ["value"] = v, ["marketplace_id"] = MarketplaceId }).ToArray());

    private static string SearchJson(List<CatalogItem> items)
    {
        var arr = new JsonArray();
        foreach (var i in items)
        {
            var ids = new JsonArray();
            if (i.Ean != "") ids.Add(new JsonObject { ["IdentifierType"] = "EAN", ["Identifier"] = i.Ean });
            if (i.Isbn != "") ids.Add(new JsonObject { ["IdentifierType"] = "ISBN", ["Identifier"] = i.Isbn });
            if (i.Upc != "") ids.Add(new JsonObject { ["IdentifierType"] = "UPC", ["Identifier"] = i.Upc });
            var attrs = new JsonObject { ["item_name"] = Values(i.Title) };
            if (i.Brand != "") attrs["manufacturer"] = Values(i.Brand);
            if (i.ListPrice != null) attrs["list_price"] = new JsonArray(new JsonObject { ["value"] = i.ListPrice, ["currency"] = "JPY" });
            var classification = new JsonArray();
            var display = new JsonArray();
            if (i.SalesRank != null)
            {
                if (i.Category != "") classification.Add(new JsonObject { ["ClassificationId"] = i.Category, ["Rank"] = i.SalesRank });
                else display.Add(new JsonObject { ["WebsiteDisplayGroup"] = i.ProductGroup.ToLowerInvariant() + "_display_on_website", ["Rank"] = i.SalesRank });
            }
            arr.Add(new JsonObject
            {
                ["Asin"] = i.Asin,
                ["Identifiers"] = new JsonArray(new JsonObject { ["MarketplaceId"] = MarketplaceId, ["Identifiers"] = ids }),
                ["ProductTypes"] = new JsonArray(new JsonObject { ["MarketplaceId"] = MarketplaceId, ["ProductType"] = i.ProductGroup.ToUpperInvariant() }),
                ["Images"] = new JsonArray(new JsonObject
                {
                    ["MarketplaceId"] = MarketplaceId,
                    ["Images"] = new JsonArray(string.IsNullOrEmpty(i.ImageUrl) ? Array.Empty<JsonNode>() :
                        new JsonNode[] { new JsonObject { ["Link"] = i.ImageUrl, ["Height"] = 75, ["Width"] = 53 } }),
                }),
                ["Summaries"] = new JsonArray(new JsonObject
                {
                    ["MarketplaceId"] = MarketplaceId,
                    ["ItemName"] = i.Title,
                    ["Brand"] = i.Brand,
                    ["Manufacturer"] = i.Brand,
                    ["WebsiteDisplayGroupName"] = i.ProductGroup,
                }),
                ["SalesRanks"] = new JsonArray(new JsonObject { ["MarketplaceId"] = MarketplaceId, ["ClassificationRanks"] = classification, ["DisplayGroupRanks"] = display }),
                ["Attributes"] = attrs,
            });
        }
        return arr.ToJsonString(Market.Json);
    }

    // ---------------------------------------------------------------- MWS XML

    private static readonly XNamespace Ns = "http://mws.amazonservices.com/schema/Products/2011-10-01";

    private static XElement XMoney(string name, decimal amount) =>
        new(Ns + name, new XElement(Ns + "CurrencyCode", "JPY"), new XElement(Ns + "Amount", amount.ToString("0.00", CultureInfo.InvariantCulture)));

    /// <summary>
    /// In this stub, ShipsDomestically is always True, ShippingTime Max is always "0-2 days" and
    /// NumberOfOfferListingsConsidered is always 1, and any rating under 90 becomes "Less than
    /// 70%". MWS sets these values per offer and also has 70-79% and 80-89% bands.
    /// </summary>
    private static XElement LowestOfferListing(OfferView v, List<OfferView> all) => new(Ns + "LowestOfferListing",
        new XElement(Ns + "Qualifiers",
            new XElement(Ns + "ItemCondition", v.Offer.Condition),
            new XElement(Ns + "ItemSubcondition", v.Offer.SubCondition),
            new XElement(Ns + "FulfillmentChannel", v.Offer.IsFba ? "Amazon" : "Merchant"),
            new XElement(Ns + "ShipsDomestically", "True"),
            new XElement(Ns + "ShippingTime", new XElement(Ns + "Max", "0-2 days")),
            new XElement(Ns + "SellerPositiveFeedbackRating", v.Offer.FeedbackRating >= 98 ? "98-100%" : v.Offer.FeedbackRating >= 95 ? "95-97%" : v.Offer.FeedbackRating >= 90 ? "90-94%" : "Less than 70%")),
        new XElement(Ns + "NumberOfOfferListingsConsidered", 1),
        new XElement(Ns + "SellerFeedbackCount", v.Offer.FeedbackCount),
        new XElement(Ns + "Price", XMoney("LandedPrice", v.Offer.Price + v.Offer.Shipping), XMoney("ListingPrice", v.Offer.Price), XMoney("Shipping", v.Offer.Shipping)),
        new XElement(Ns + "MultipleOffersAtLowestPrice", all.Count(o => o.Offer.Price + o.Offer.Shipping == v.Offer.Price + v.Offer.Shipping && o.Offer.Condition == v.Offer.Condition) > 1 ? "True" : "False"));

    private static string OffersXml(List<CatalogItem> catalog, List<Listing> listings, string seller, string[] asins, string[] skus, string condition, bool excludeMe)
    {
        bool bySku = skus != null;
        var root = new XElement(Ns + (bySku ? "GetLowestOfferListingsForSKUResponse" : "GetLowestOfferListingsForASINResponse"));
        foreach (var id in bySku ? skus : asins)
        {
            var l = bySku ? listings.FirstOrDefault(x => x.Sku == id) : null;
            var asin = bySku ? l?.Asin : id;
            var item = asin == null ? null : catalog.FirstOrDefault(i => string.Equals(i.Asin, asin, StringComparison.OrdinalIgnoreCase));
            var result = new XElement(Ns + (bySku ? "GetLowestOfferListingsForSKUResult" : "GetLowestOfferListingsForASINResult"),
                new XAttribute(bySku ? "SellerSKU" : "ASIN", id), new XAttribute("status", item == null ? "ClientError" : "Success"));
            if (item != null)
            {
                var offers = OffersOn(item, listings, seller, condition, excludeMe);
                result.Add(new XElement(Ns + "AllOfferListingsConsidered", "true"),
                    new XElement(Ns + "Product",
                        new XElement(Ns + "Identifiers",
                            new XElement(Ns + "MarketplaceASIN", new XElement(Ns + "MarketplaceId", MarketplaceId), new XElement(Ns + "ASIN", item.Asin)),
                            bySku ? new XElement(Ns + "SKUIdentifier", new XElement(Ns + "MarketplaceId", MarketplaceId), new XElement(Ns + "SellerId", seller), new XElement(Ns + "SellerSKU", id)) : null),
                        new XElement(Ns + "LowestOfferListings", offers.Select(o => LowestOfferListing(o, offers)))));
            }
            else result.Add(new XElement(Ns + "Error", new XElement(Ns + "Type", "Sender"), new XElement(Ns + "Code", "InvalidParameterValue"), new XElement(Ns + "Message", "Invalid " + (bySku ? "SellerSKU" : "ASIN") + " " + id)));
            root.Add(result);
        }
        return root.ToString();
    }

    private static string PricingXml(List<CatalogItem> catalog, List<Listing> listings, string seller, string[] ids, bool bySku)
    {
        var root = new XElement(Ns + (bySku ? "GetCompetitivePricingForSKUResponse" : "GetCompetitivePricingForASINResponse"));
        foreach (var id in ids)
        {
            var l = bySku ? listings.FirstOrDefault(x => x.Sku == id) : null;
            var asin = bySku ? l?.Asin : id;
            var item = asin == null ? null : catalog.FirstOrDefault(i => string.Equals(i.Asin, asin, StringComparison.OrdinalIgnoreCase));
            var result = new XElement(Ns + (bySku ? "GetCompetitivePricingForSKUResult" : "GetCompetitivePricingForASINResult"),
                new XAttribute(bySku ? "SellerSKU" : "ASIN", id), new XAttribute("status", item == null ? "ClientError" : "Success"));
            if (item != null)
            {
                var offers = OffersOn(item, listings, seller, null, false);
                XElement Cp(string cpId, OfferView v) => v == null ? null : new XElement(Ns + "CompetitivePrice",
                    new XAttribute("belongsToRequester", v.Offer.SellerId == seller ? "true" : "false"), new XAttribute("condition", v.Offer.Condition), new XAttribute("subcondition", v.Offer.SubCondition),
                    new XElement(Ns + "CompetitivePriceId", cpId),
                    new XElement(Ns + "Price", XMoney("LandedPrice", v.Offer.Price + v.Offer.Shipping), XMoney("ListingPrice", v.Offer.Price), XMoney("Shipping", v.Offer.Shipping)));
                result.Add(new XElement(Ns + "Product",
                    new XElement(Ns + "Identifiers", new XElement(Ns + "MarketplaceASIN", new XElement(Ns + "MarketplaceId", MarketplaceId), new XElement(Ns + "ASIN", item.Asin))),
                    new XElement(Ns + "CompetitivePricing",
                        new XElement(Ns + "CompetitivePrices", Cp("1", BuyBox(offers, "New")), Cp("2", BuyBox(offers, "Used"))),
                        new XElement(Ns + "NumberOfOfferListings", new[] { "Any", "New", "Used", "Collectible" }.Select(c =>
                            new XElement(Ns + "OfferListingCount", new XAttribute("condition", c), c == "Any" ? offers.Count : offers.Count(o => o.Offer.Condition == c))))),
                    new XElement(Ns + "SalesRankings", item.SalesRank == null ? null : new XElement(Ns + "SalesRank",
                        new XElement(Ns + "ProductCategoryId", string.IsNullOrEmpty(item.Category) ? item.ProductGroup.ToLowerInvariant() + "_display_on_website" : item.Category),
                        new XElement(Ns + "Rank", item.SalesRank)))));
            }
            root.Add(result);
        }
        return root.ToString();
    }

    private static string SearchXml(List<CatalogItem> items)
    {
        XNamespace ns2 = "http://mws.amazonservices.com/schema/Products/2011-10-01/default.xsd";
        var root = new XElement(Ns + "ListMatchingProductsResponse",
            new XAttribute(XNamespace.Xmlns + "ns2", ns2.NamespaceName),
            new XElement(Ns + "ListMatchingProductsResult",
                new XElement(Ns + "Products", items.Select(i => new XElement(Ns + "Product",
                    new XElement(Ns + "Identifiers", new XElement(Ns + "MarketplaceASIN", new XElement(Ns + "MarketplaceId", MarketplaceId), new XElement(Ns + "ASIN", i.Asin))),
                    new XElement(Ns + "AttributeSets", new XElement(ns2 + "ItemAttributes",
                        new XElement(ns2 + "Title", i.Title),
                        i.Brand != "" ? new XElement(ns2 + "Manufacturer", i.Brand) : null,
                        i.ListPrice != null ? new XElement(ns2 + "ListPrice", new XElement(ns2 + "Amount", i.ListPrice), new XElement(ns2 + "CurrencyCode", "JPY")) : null,
                        new XElement(ns2 + "ProductGroup", i.ProductGroup),
                        string.IsNullOrEmpty(i.ImageUrl) ? null : new XElement(ns2 + "SmallImage", new XElement(ns2 + "URL", i.ImageUrl)))),
                    new XElement(Ns + "Relationships"),
                    new XElement(Ns + "SalesRankings", i.SalesRank == null ? null : new XElement(Ns + "SalesRank",
                        new XElement(Ns + "ProductCategoryId", string.IsNullOrEmpty(i.Category) ? i.ProductGroup.ToLowerInvariant() + "_display_on_website" : i.Category),
                        new XElement(Ns + "Rank", i.SalesRank))))))));
        return root.ToString();
    }
}
