/*
 * Maps INVOICE_TYPES rows onto InvoiceType entities, using a string key, and keeps one
 * InvoiceTypeManager for the process. The nested holder loads all rows on first use and registers
 * the manager with VersionManager for the base version. OnVersionChaged then raises a static flag,
 * and the next read of Instance reloads the data and clears the flag. A reference held from
 * earlier is the same object, and its data changes only when some caller reads Instance again.
 */
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Setup.Services.VersionManagement;

namespace Raldevio.Universe.Payment.CommonElements
{
    /// <summary>
    /// Column names read by the TableBinding attributes on InvoiceType.
    /// </summary>
    class InvoiceTypeTableNames
    {
		internal const string TableName = "INVOICE_TYPES";
		internal const string Code = "INVOICE_TYPE_CODE";
		internal const string Description = "DESCRIPTION";
		internal const string EdifactCode = "EDIFACT_CODE";
    
    }

    class InvoiceTypeMemberNames
    {
        internal const string Code = "Code";
        internal const string Description = "Description";
        internal const string EdifactCode = "EdifactCode";
    }
    #region InvoiceType
    public class InvoiceType : BaseEntity
    {
		private string m_code;
		private string m_description;
		private string m_edifactCode;
		
		public InvoiceType()
		{
		}
		
		[TableBinding(InvoiceTypeTableNames.TableName,InvoiceTypeTableNames.Code)]
		public string Code
		{
			get {return m_code;}
            set {
                SetPropertyValue(InvoiceTypeMemberNames.Code,ref m_code,value);
            }
		}
		
		[TableBinding(InvoiceTypeTableNames.TableName,InvoiceTypeTableNames.Description)]
		public string Description
		{
			get {return m_description;}
            set {
                SetPropertyValue(InvoiceTypeMemberNames.Description,ref m_description,value);
            }
		}
		
		[TableBinding(InvoiceTypeTableNames.TableName,InvoiceTypeTableNames.EdifactCode)]
		public string EdifactCode
		{
			get {return m_edifactCode;}
            set {
                SetPropertyValue(InvoiceTypeMemberNames.EdifactCode,ref m_edifactCode,value);
            }
		}
		
	}
    #endregion
    #region InvoiceTypeManager
    /// <summary>
    /// Класс, выполняющий загрузку всех типов инвойсов при инициализации платежного модуля.
    /// </summary>
    public class InvoiceTypeManager : BaseEntityManagerWithDefAccessor<InvoiceType, dsInvoiceTypes, string, SimplePKFilter>, IVersionChangeNotification
    {
        /// <summary>
        /// Static and shared by the holder and OnVersionChaged; it is cleared only after ReLoad
        /// returns, so a reload that throws leaves it set and the next read tries again.
        /// </summary>
        private static bool isRefrechNeeded;

        #region Nested class
        private class Nested
        {
            private static readonly InvoiceTypeManager m_Inst = new InvoiceTypeManager();

            /// <summary>
            /// Loads before registering, so a notification can only ask for a reload of data that
            /// is already loaded.
            /// </summary>
            static Nested()
            {
                m_Inst.Load();
                VersionManager.Instance.RegisterForVersionChangeNotification(SupportedVersions.BaseVersion, m_Inst, false, false);
            }

            internal static InvoiceTypeManager Instance
            {
                get
                {
                    // ReLoad refreshes the data here, while the static constructor uses Load for
                    // the first fill.
                    if (isRefrechNeeded)
                    {
                        m_Inst.ReLoad();
                        isRefrechNeeded = false;
                    }

                    return m_Inst;
                }
            }
        }
        #endregion

        #region Public methods
        public static InvoiceTypeManager Instance
        {
            get
            {
                return Nested.Instance;
            }
        }
        #endregion

        #region IVersionChangeNotification
        /// <summary>
        /// Only sets the flag; no data is read until the next access to Instance.
        /// </summary>
        public void OnVersionChaged()
        {
            isRefrechNeeded = true;
        }
        #endregion
    }
    #endregion
}
