/*
 * Maps rows of PAY_SUB_FORMATS onto SubFormat entities, with each property bound to one column of
 * that table by TableBinding. A sub-format points to its parent format through a PAY_FORMATS_ID
 * column, the same column name that FormatDBFields uses as the key of PAY_FORMATS. Setters report
 * their changes through SetPropertyValue using the internal SubFormatAttributes names.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.ComponentManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;

namespace Raldevio.Universe.Payment.Services.CommonElements.Formats
{
    public class SubFormatDBFields
	{
        public const string TableName                   = "PAY_SUB_FORMATS";
        public const string SubFormatID                 = "PAY_SUB_FORMATS_ID";
        public const string FormatID                    = "PAY_FORMATS_ID";
		public const string FormatCode                  = "SUB_FORMAT_CODE";
		public const string FormatName                  = "SUB_FORMAT_NAME";
		public const string Description                 = "DESCRIPTION";
	}

	/// <summary>
	/// Internal names given to SetPropertyValue; FormatCode and FormatName keep these names
	/// although their columns carry the SUB_FORMAT_ prefix.
	/// </summary>
	internal class SubFormatAttributes
	{
        internal const string FormatID                    = "FormatID";
		internal const string FormatCode                  = "FormatCode";
		internal const string FormatName                  = "FormatName";
		internal const string Description                 = "Description";
	}

	public class SubFormat : BaseEntity
	{
		private int m_FormatID;
		private int m_FormatCode;
		private string m_FormatName;
		private string m_Description;
		
        /// <summary>
        /// Holds the parent format's ID read from the PAY_FORMATS_ID column; no converter is
        /// involved, so the value is the plain integer.
        /// </summary>
        [TableBinding(SubFormatDBFields.TableName,SubFormatDBFields.FormatID)]
		public int FormatID
		{
			get {return m_FormatID;}
            set {
                    SetPropertyValue(SubFormatAttributes.FormatID,ref m_FormatID,value);
            }
		}
		
        [TableBinding(SubFormatDBFields.TableName,SubFormatDBFields.FormatCode)]
		public int FormatCode
		{
			get {return m_FormatCode;}
            set {
                    SetPropertyValue(SubFormatAttributes.FormatCode,ref m_FormatCode,value);
            }
		}
		
        [TableBinding(SubFormatDBFields.TableName,SubFormatDBFields.FormatName)]
		public string FormatName
		{
			get {return m_FormatName;}
            set {
                    SetPropertyValue(SubFormatAttributes.FormatName,ref m_FormatName,value);
            }
		}
		
        [TableBinding(SubFormatDBFields.TableName,SubFormatDBFields.Description)]
		public string Description
		{
			get {return m_Description;}
            set {
                    SetPropertyValue(SubFormatAttributes.Description,ref m_Description,value);
            }
		}
		
	}
    
	
}
