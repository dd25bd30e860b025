// Stand-in for the sync web service (Sync/Service1): the members that the suite calls, answered
// from the stand-in's own data files (data/); dates are computed from today. A DataSet is written
// as the client's DataSet deserializer reads it: the schema, then the diffgram.
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace wettersync
{
    /// <summary>
    /// Call parses the SOAP request, takes the first element inside Body as the method, and reads
    /// each parameter as a child of that name in Namespace, using "" for a missing one. It then
    /// dispatches on the method's name and wraps the result with Envelope; a method name not in the
    /// switch throws, which Program answers as a SOAP fault with status 500. The table methods
    /// first check the key with Zugang. On refusal they return a DataSet named "fehler" holding one
    /// reason row in place of an "ok" set, while getFile throws instead. insertLOG appends one
    /// tab-separated line to log.txt in the parent folder of the data folder, holding a lock on the
    /// instance while it writes.
    /// </summary>
    public class Service1
    {
        public const string Namespace = "http://www.weatherhost.example/WetterSync/Service1";
        private const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";

        private readonly string daten;
        private readonly string key;
        private readonly string log;

        public Service1(string daten, string key)
        {
            this.daten = daten;
            this.key = key;
            log = Path.Combine(Path.GetDirectoryName(daten), "log.txt");
        }

        // One SOAP request in, the SOAP answer out.
        public string Call(string request)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(request);
            XmlElement call = doc.GetElementsByTagName("Body", Soap)[0].ChildNodes.OfType<XmlElement>().First();
            Func<string, string> p = name => call[name, Namespace] == null ? "" : call[name, Namespace].InnerText;

            object result;
            switch (call.LocalName)
            {
                case "getStatus": result = p("wert"); break;
                case "getStatusNew": result = p("wert"); break;
                case "getVersionClient": result = File.ReadAllText(Path.Combine(daten, "version.txt")).Trim(); break;
                case "insertLOG": insertLOG(p("userName"), p("pdaName"), p("work"), p("version")); result = null; break;
                case "getCities": result = getCities(p("comID")); break;
                case "getWetterdaten": result = getWetterdaten(p("comID"), p("stadtNr")); break;
                case "getSchneeRegionen": result = getSchneeRegionen(p("comID"), p("land")); break;
                case "getSchneeDaten": result = getSchneeDaten(p("comID"), p("ufi")); break;
                case "getFile": result = getFile(p("comID"), p("name")); break;
                // The licence activation: always refused, and no key is ever valid.
                case "getComID": result = "Keine Freischaltung möglich: der Dienst vergibt keine Schlüssel."; break;
                case "checkComID": result = false; break;
                case "checkUserPasswort":
                case "checkUserPasswort1236355436543363": result = "Anmeldung abgelehnt"; break;
                default: throw new InvalidOperationException("unbekannte Methode " + call.LocalName);
            }
            return Envelope(call.LocalName, result);
        }

        private void insertLOG(string userName, string pdaName, string work, string version)
        {
            lock (this)
                File.AppendAllText(log, string.Join("\t", DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss"),
                    userName, pdaName, work, version) + Environment.NewLine);
        }

        private DataSet getCities(string comID)
        {
            if (!Zugang(comID)) return Abgelehnt("kein Zugang");
            return Ok(Lies("staedte.xml"));
        }

        private DataSet getWetterdaten(string comID, string stadtNr)
        {
            if (!Zugang(comID)) return Abgelehnt("kein Zugang");
            DataRow[] tage = Lies("wetter.xml").Select("Stadtnr = '" + stadtNr.Replace("'", "") + "'", "Tag");
            if (tage.Length == 0) return Abgelehnt("unbekannte Stadt");

            DataTable dt = new DataTable("Wetter");
            dt.Columns.Add("Datum");
            dt.Columns.Add("Actualized");
            foreach (DataColumn c in tage[0].Table.Columns)
                if (c.ColumnName != "Stadtnr" && c.ColumnName != "Tag") dt.Columns.Add(c.ColumnName);
            dt.Columns.Add("icon_vormittag");
            dt.Columns.Add("icon_nachmittag");
            dt.Columns.Add("icon_nacht");
            foreach (DataRow tag in tage)
            {
                DataRow row = dt.NewRow();
                foreach (DataColumn c in tag.Table.Columns)
                    if (dt.Columns.Contains(c.ColumnName)) row[c.ColumnName] = tag[c];
                row["Datum"] = DateTime.Today.AddDays(int.Parse(tag["Tag"].ToString())).ToString("dd.MM.yyyy") + " 06:00";
                row["Actualized"] = DateTime.Now.ToString("dd.MM.yyyy HH:mm");
                row["icon_vormittag"] = "static/day/" + tag["WetterVormittag_neu"] + ".bmp";
                row["icon_nachmittag"] = "static/day/" + tag["WetterNachmittag_neu"] + ".bmp";
                row["icon_nacht"] = "static/night/" + tag["WetterNacht_neu"] + ".bmp";
                dt.Rows.Add(row);
            }
            return Ok(dt);
        }

        private DataSet getSchneeRegionen(string comID, string land)
        {
            if (!Zugang(comID)) return Abgelehnt("kein Zugang");
            DataTable regionen = Lies("regionen.xml");
            DataTable dt = regionen.Clone();
            foreach (DataRow row in regionen.Select("country_code = '" + land.Replace("'", "") + "'"))
                dt.ImportRow(row);
            if (dt.Rows.Count == 0) return Abgelehnt("unbekanntes Land");
            return Ok(dt);
        }

        private DataSet getSchneeDaten(string comID, string ufi)
        {
            if (!Zugang(comID)) return Abgelehnt("kein Zugang");
            DataTable berichte = Lies("schnee.xml");
            DataRow[] bericht = berichte.Select("ufi = '" + ufi.Replace("'", "") + "'");
            if (bericht.Length == 0) return Abgelehnt("unbekanntes Skigebiet");

            // The data gives the days since the last snowfall; the report gives dates.
            DataTable dt = berichte.Clone();
            dt.Columns.Remove("tage_seit_schneefall");
            dt.Columns.Add("snow_lastfall");
            dt.Columns.Add("update_date_local");
            dt.ImportRow(bericht[0]);
            dt.Rows[0]["snow_lastfall"] = DateTime.Today.AddDays(-int.Parse(bericht[0]["tage_seit_schneefall"].ToString())).ToString("yyyy-MM-dd");
            dt.Rows[0]["update_date_local"] = DateTime.Today.ToString("yyyy-MM-dd");
            return Ok(dt);
        }

        // A file below files/; a name outside it, or an unknown one, is refused.
        private byte[] getFile(string comID, string name)
        {
            if (!Zugang(comID)) throw new UnauthorizedAccessException("kein Zugang");
            string files = Path.GetFullPath(Path.Combine(daten, "files")) + Path.DirectorySeparatorChar;
            string file = Path.GetFullPath(Path.Combine(files, name.Replace('\\', '/').TrimStart('/')));
            if (!file.StartsWith(files) || !File.Exists(file)) throw new FileNotFoundException("unbekannte Datei " + name);
            return File.ReadAllBytes(file);
        }

        // Only the key given at the start opens the data.
        private bool Zugang(string comID)
        {
            return key != null && comID == key;
        }

        private DataTable Lies(string datei)
        {
            DataSet ds = new DataSet();
            ds.ReadXml(Path.Combine(daten, datei));
            return ds.Tables[0];
        }

        private static DataSet Ok(DataTable dt)
        {
            DataSet ds = new DataSet("ok");
            ds.Tables.Add(dt.Copy());
            ds.AcceptChanges();
            return ds;
        }

        // An answer that is not named "ok", with one table holding the reason.
        private static DataSet Abgelehnt(string meldung)
        {
            DataSet ds = new DataSet("fehler");
            DataTable dt = ds.Tables.Add("fehler");
            dt.Columns.Add("meldung");
            dt.Rows.Add(meldung);
            ds.AcceptChanges();
            return ds;
        }

        private static string Envelope(string method, object result)
        {
            StringBuilder s = new StringBuilder();
            using (XmlWriter w = XmlWriter.Create(s, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                w.WriteStartElement("soap", "Envelope", Soap);
                w.WriteStartElement("soap", "Body", Soap);
                w.WriteStartElement(method + "Response", Namespace);
                if (result != null)
                {
                    w.WriteStartElement(method + "Result", Namespace);
                    if (result is DataSet)
                    {
                        ((DataSet)result).WriteXmlSchema(w);
                        ((DataSet)result).WriteXml(w, XmlWriteMode.DiffGram);
                    }
                    else if (result is byte[])
                        w.WriteBase64((byte[])result, 0, ((byte[])result).Length);
                    else if (result is bool)
                        w.WriteString((bool)result ? "true" : "false");
                    else
                        w.WriteString(result.ToString());
                    w.WriteEndElement();
                }
                w.WriteEndDocument();
            }
            return s.ToString();
        }

        public static string Fault(string message)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"" + Soap + "\"><soap:Body><soap:Fault>"
                + "<faultcode>soap:Server</faultcode><faultstring>" + System.Security.SecurityElement.Escape(message)
                + "</faultstring></soap:Fault></soap:Body></soap:Envelope>";
        }
    }
}
