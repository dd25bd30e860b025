/*
 * Loads one XML file into a DataSet and serves values from the first row of its first table,
 * looked up by column name. The table name doubles as the region title. readDaten must succeed
 * before getDaten or getSkiRegion is called, since both use the table it stores.
 */
using System;
using System.IO;
using System.Data;
using System.Reflection;

namespace dwindows
{
    public class WetterDataReader
    {
        private string pfad;
        private System.Data.DataSet ds;
        private System.Data.DataTable dt;

        public WetterDataReader()
        {
            pfad = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            pfad += "\\";
        }

        public bool readDaten(string readPos)
        {
            if (!openDatenXML(readPos))
                return (false);

            dt = ds.Tables[0];

            return (true);  
        }

        private bool openDatenXML(string datei)
        {
            ds = new System.Data.DataSet();
            try
            {                
                // The file is fdv1\<name>.xml under the executable's folder. Any read error
                // returns false and leaves dt unset.
                ds.ReadXml(pfad +"fdv1\\"+ datei+".xml");
                
            }
            catch
            {
                return (false);
            }

            return (true);  
        }

        public string getDaten(string itemName)
        {
            // IndexOf returns -1 for an unknown name, and indexing ItemArray with -1 throws; a
            // table without rows also throws.
            int spaltenNr=dt.Columns.IndexOf(itemName);

            return dt.Rows[0].ItemArray[spaltenNr].ToString();
        }

        public string getSkiRegion()
        {
            return dt.TableName;
        }
    }
}
