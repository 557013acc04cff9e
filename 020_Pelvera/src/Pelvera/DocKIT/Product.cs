/*
 * Static store of product identity text, license and evaluation fields, and the Jet text
 * delimiter. One of the two InitializeProductInfo overloads sets the identity fields. This class
 * never assigns the license, evaluation and DBVersion fields. ApplicationName is built from the
 * current field values each time it is read.
 */
using System;
using System.Diagnostics;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.DocKIT
{
	/// <summary>
	/// Summary description for Product.
	/// </summary>
	public static class Product
	{
		public static string Name;
		public static string FullName;
		public static string ShortName;
		public static string Version;
		public static string DBVersion;
		public static string CopyRight;
		public static string Contact;
		
		//For New Change Management

		public static EvalTypeEnum EvalType;	
		public static bool IsEvalPeriodExpired;
		public static bool IsEvalPeriodStarted;
		public static string ValidUntilDisplayName;
		public static string ValidUntilDate;
		public static string ValidFromDisplayName;
		public static string ValidFromDate;
		public static string LicenseType;
		public static string LicenseDescription;
		public static string LicenseDisplayName;
		public static string LicenseCount;
		public static string LicenseEdition;
		public static string CustomerName;
		public static string EvalMessage;
		public static string EvalDayOnMessage;
		public static string EvalNthDay;
		public static string EvalTotalPeriod;

		public static string ApplicationName
		{
			get
			{
				// Example: FullName "X", IsX64Edition true, Version "1.2" and EvalType Eval give
				// "X (x64 Edition) v1.2 (Evaluation Version)".
				string evaluationVersion = (EvalType == EvalTypeEnum.Eval || EvalType == EvalTypeEnum.NFRLicense)?" (Evaluation Version)":"";
				return FullName + EditionName + " v" + Version + evaluationVersion;
			}
		}
		public static bool IsX64Edition;
		public static string EditionName
		{
			get
			{
				string editionName = IsX64Edition ? " (x64 Edition)" : "";
				return editionName;
			}
		}

		public static void InitializeProductInfo()
		{
			Name = "DocKIT";
			ShortName = "DocKIT";
			FullName = "DocKIT for SharePoint 2010";
			Version = "6.0.0";
			CopyRight = "Copyright © 2002-2012 Contoso Software Ltd. All rights reserved.";
			Contact = "Email: support@contoso-software.example   Web: www.contoso-software.example";
		}

		/// <summary>
		/// A null versionInfo leaves every field unchanged.
		/// </summary>
		public static void InitializeProductInfo(FileVersionInfo versionInfo)
		{
			if(versionInfo != null)
			{
				Name = versionInfo.ProductName;
				ShortName = versionInfo.ProductName;
				FullName = versionInfo.FileDescription;
				// The build part is added only when it is not zero: 5.1.0 gives "5.1" and 5.1.3
				// gives "5.1.3". The revision part is never used.
				Version = string.Format("{0}.{1}{2}", versionInfo.ProductMajorPart, versionInfo.ProductMinorPart, 
					versionInfo.ProductBuildPart != 0 ? "." + versionInfo.ProductBuildPart.ToString() : "");
				CopyRight = versionInfo.LegalCopyright;
				Contact = "Email: support@contoso-software.example   Web: www.contoso-software.example";
			}
		}

		/// <summary>
		/// The registry is read again on every access, and nothing is cached.
		/// </summary>
		public static string JetTextDelimiter
		{
			get
			{
				string delimeter = ",";
				Microsoft.Win32.RegistryKey rk = null;
				try
				{
					string registryPath = "SOFTWARE\\Microsoft\\Jet\\4.0\\Engines\\Text";
					rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(registryPath);
					// If the key or the value is missing, the exception is caught below and a
					// comma is used.
					string delimeterString = rk.GetValue("Format").ToString();
					if(string.Equals(delimeterString, "CSVDelimited", StringComparison.InvariantCultureIgnoreCase))
						delimeter = ",";
					else if(string.Equals(delimeterString, "TabDelimited", StringComparison.InvariantCultureIgnoreCase))
						delimeter = "\t";
					else if(delimeterString.Length > 10)
					{
						// "Delimited(" is 10 characters long, so "Delimited(;)" yields ";".
						// Shorter values that match nothing keep the comma.
						delimeter = delimeterString.Substring(10, 1);
					}
				}
				catch(Exception ex)
				{
					delimeter = ",";
					Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "JetTextDelimiter", ex.Message);
				}
				finally
				{
					if(rk != null)
					{
						rk.Close();
						rk = null;
					}
				}
				return delimeter;
			}
		}
	}
}
