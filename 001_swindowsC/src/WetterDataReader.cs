/*
 * Loads a weather XML file into a DataSet and returns single values from the first row of its
 * first table. readDaten must succeed before getDaten or getStadt are called.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

using System.Data;

namespace swindowsC
{
	public class WetterDataReader  
  	{ 
  		private string pfad;
    	private DataSet   ds;
    	private DataTable dt;

  		public WetterDataReader() 
  		{ 
     			// The data file is looked for under fdv next to the assembly.
     			pfad = Path.GetDirectoryName( Assembly.GetExecutingAssembly().Location);
      			pfad+="\\";		
  		}
  		
  		public bool readDaten (string readPos)
  		{
  			
  			if (!openDatenXML(readPos))
      		return false;  
     		
      		// A file with no tables throws here, since it is not caught.
      		dt = ds.Tables[0];

  			return true;
  		}
  		
  		
  		private bool openDatenXML(string datei)
   		{ 
      		ds = new DataSet(); 
      		try 
      		{ 
        		ds.ReadXml(pfad+"fdv\\"+datei+".xml");
      		} 
      		catch 
      		{ 
         		return false; 
      		} 
      		return true; 
   		}
		
		public string getDaten(string itemName)
  		{
			// An unknown name gives -1, which then throws as an index.
			int dex = dt.Columns.IndexOf(itemName);		
  			return dt.Rows[0].ItemArray[dex].ToString();
  		}
  		
  		public string getStadt ()
  		{
  			// This is the table's name, taken from the XML element that formed it.
  			return dt.TableName;
  		}
  	}
}
