// Stand-in for the store of the remote Torvozo DTA services: catalogues (with their contractor,
// sales channel and version), orders, contacts, addresses and the configuration (sales
// channels, points of sale, notifications), one XML file each under GPath\DTAStore
// (G7PATH/DTAStore).
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using GWSDTACommon;
using GACDTA.ConfigurationService;

namespace TorvozoDTAServices
{
    /// <summary>A catalogue as the inventory service keeps it.</summary>
    public class StoredCatalog
    {
        public string SalesChannelName;
        public long Version;
        public Contractor Contractor;
        public Catalog Catalog;
    }

    /// <summary>The sales channels, points of sale and notifications of the configuration service.</summary>
    public class StoredConfiguration
    {
        public SalesChannel[] SalesChannels;
        public PointOfSale[] PointOfSales;
        public Notification[] Notifications;
    }

    public static class Store
    {
        private static readonly object Lock = new object();
        private static readonly Type[] ContactTypes = { typeof(B2CContact), typeof(B2BContact), typeof(GroupContact) };

        public static string Root
        {
            get
            {
                string g7 = Environment.GetEnvironmentVariable("G7PATH");
                if (string.IsNullOrEmpty(g7)) g7 = "g7";
                return Path.Combine(g7, "DTAStore");
            }
        }

        private static string FileOf(string folder, string id)
        {
            return Path.Combine(Path.Combine(Root, folder), id + ".xml");
        }

        private static XmlSerializer Serializer(Type t)
        {
            return typeof(Contact).IsAssignableFrom(t) ? new XmlSerializer(typeof(Contact), ContactTypes) : new XmlSerializer(t);
        }

        public static void Save(string folder, string id, object value)
        {
            lock (Lock)
            {
                string file = FileOf(folder, id);
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                using (var w = new StreamWriter(file)) Serializer(value.GetType()).Serialize(w, value);
            }
        }

        public static T Load<T>(string folder, string id) where T : class
        {
            lock (Lock)
            {
                string file = FileOf(folder, id);
                if (id == null || !File.Exists(file)) return null;
                using (var r = new StreamReader(file)) return (T)Serializer(typeof(T)).Deserialize(r);
            }
        }

        public static List<T> All<T>(string folder) where T : class
        {
            var list = new List<T>();
            string dir = Path.Combine(Root, folder);
            if (!Directory.Exists(dir)) return list;
            foreach (string file in Directory.GetFiles(dir, "*.xml"))
                list.Add(Load<T>(folder, Path.GetFileNameWithoutExtension(file)));
            return list;
        }

        public static int Count(string folder)
        {
            string dir = Path.Combine(Root, folder);
            return Directory.Exists(dir) ? Directory.GetFiles(dir, "*.xml").Length : 0;
        }

        public static void SaveCatalog(StoredCatalog c) { Save("catalogs", c.Catalog.CatalogId, c); }
        public static StoredCatalog GetCatalog(string id) { return Load<StoredCatalog>("catalogs", id); }

        public static StoredConfiguration GetConfiguration()
        {
            return Load<StoredConfiguration>(".", "configuration") ?? new StoredConfiguration();
        }

        /// <summary>The catalogue that holds the product, Nothing when none does.</summary>
        public static StoredCatalog FindProduct(string productId, out Product product)
        {
            product = null;
            foreach (StoredCatalog c in All<StoredCatalog>("catalogs"))
            {
                if (c.Catalog.Products == null) continue;
                foreach (Product p in c.Catalog.Products)
                    if (p.Id == productId) { product = p; return c; }
            }
            return null;
        }
    }
}
