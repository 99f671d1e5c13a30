using System;
using System.Windows.Forms;
using System.Linq;
using System.IO;
using Pervasive.Data.SqlClient;


namespace DorraVo
{
	public partial class clsSqlHandler
	{
		
		/// <summary>
		/// Checks the table and its file in the local (Exec) or online (EX) Pervasive database 
		/// </summary>
		/// <param name="TableName">Name of the table</param>
		/// <param name="OnlineUndExtern">true for the online database, false for the local one</param>
		/// <returns>File.status</returns>
		private int CheckTableAndFileStatus(string TableName, bool OnlineUndExtern)
		{
			
			// Status codes: 0 = neither registered nor on disk, 1 = registered but file missing, 2
			// = file present but not registered, 3 = both present. Registration is bit 1 and file
			// presence bit 0.
			int intReturn = 0;
			
			if (OnlineUndExtern)
			{
				// Contains is an exact, case-sensitive match against the cached list, so a
				// differently cased name counts as missing.
				if (sTableListEX.Contains(TableName))
				{
					//--- Table and File OK	
					if (File.Exists(sDataPathEX + @"\" + TableName + ".mkd")) intReturn = 3;
					//--- Table ok and file missing
					else intReturn = 1;  
				}

				else
				{
					//--- Table missing and file ok
					if (File.Exists(sDataPathEX + @"\" + TableName + ".mkd")) intReturn = 2;
					//--- Table and File missing
					else intReturn = 0; 
				}
			}

			else
			{
				// Same checks against the local list and data path; the file is expected as
				// TableName.mkd directly under that path.
				if (sTableList.Contains(TableName))
				{
					//--- Table and File OK	
					if (File.Exists(sDataPathExec + @"\" + TableName + ".mkd")) intReturn = 3;
					//--- Table ok and file missing
					else intReturn = 1;  
				}

				else
				{
					//--- Table missing and file ok
					if (File.Exists(sDataPathExec + @"\" + TableName + ".mkd")) intReturn = 2;
					//--- Table and File missing
					else intReturn = 0;  
				}
			}
			
			return intReturn;
		}
		
	}
}
