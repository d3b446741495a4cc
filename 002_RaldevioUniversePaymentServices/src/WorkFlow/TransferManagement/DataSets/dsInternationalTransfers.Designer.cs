#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    /// <summary>
    /// Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsInternationalTransfers")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsInternationalTransfers : global::System.Data.DataSet {
        /// <summary>
        /// Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class PAYMENTDataTable : global::System.Data.TypedTableBase<PAYMENTRow> {
            
            private global::System.Data.DataColumn columnPAYMENT_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnCHARGE_ACC;
            
            private global::System.Data.DataColumn columnACC_CODE;
            
            private global::System.Data.DataColumn columnDEPOSIT_CODE;
            
            private global::System.Data.DataColumn columnTYPE;
            
            private global::System.Data.DataColumn columnREFERENCE;
            
            private global::System.Data.DataColumn columnSTATUS;
            
            private global::System.Data.DataColumn columnAMOUNT;
            
            private global::System.Data.DataColumn columnBOOK_DATE;
            
            private global::System.Data.DataColumn columnBUDGET_CODE;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE1;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE2;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE3;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE4;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE1;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE2;
            
            private global::System.Data.DataColumn columnCREATION_DATE;
            
            private global::System.Data.DataColumn columnCREATION_TIME;
            
            private global::System.Data.DataColumn columnUPDATE_DATE;
            
            private global::System.Data.DataColumn columnUPDATE_TIME;
            
            private global::System.Data.DataColumn columnVALIDATION_DATE;
            
            private global::System.Data.DataColumn columnVALIDATION_TIME;
            
            private global::System.Data.DataColumn columnPERMISSION_DATE;
            
            private global::System.Data.DataColumn columnPERMISSION_TIME;
            
            private global::System.Data.DataColumn columnPREPARATION_DATE;
            
            private global::System.Data.DataColumn columnPREPARATION_TIME;
            
            private global::System.Data.DataColumn columnDELIVERY_DATE;
            
            private global::System.Data.DataColumn columnDELIVERY_TIME;
            
            private global::System.Data.DataColumn columnSIGNING_DATE;
            
            private global::System.Data.DataColumn columnSENDING_DATE;
            
            private global::System.Data.DataColumn columnPAYMENT_DATE;
            
            private global::System.Data.DataColumn columnORIGIN;
            
            private global::System.Data.DataColumn columnORIGIN_TEXT;
            
            private global::System.Data.DataColumn columnTICKET_FLAG;
            
            private global::System.Data.DataColumn columnFORMAT_CODE;
            
            private global::System.Data.DataColumn columnREGIME_CODE;
            
            private global::System.Data.DataColumn columnPROTOCOL_CODE;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
            private global::System.Data.DataColumn columnCMP_CODE;
            
            private global::System.Data.DataColumn columnCUR_CODE;
            
            private global::System.Data.DataColumn columnCOUNTRY_CODE;
            
            private global::System.Data.DataColumn columnCLIENT_CODE;
            
            private global::System.Data.DataColumn columnECO_CODE;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnRANK;
            
            private global::System.Data.DataColumn columnDEP_SITE_NUMBER;
            
            private global::System.Data.DataColumn columnCLIENT_BANK_CUR;
            
            private global::System.Data.DataColumn columnLINK_NUMBER;
            
            private global::System.Data.DataColumn columnCASH_FLAG;
            
            private global::System.Data.DataColumn columnCASH_CMP;
            
            private global::System.Data.DataColumn columnCASH_ACC;
            
            private global::System.Data.DataColumn columnTHP_EXTRA_FLAG;
            
            private global::System.Data.DataColumn columnROWVERSION;
            
            private global::System.Data.DataColumn columnCORRESPONDENCE;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CLIENT;
            
            private global::System.Data.DataColumn columnSELL_BY_DATE;
            
            private global::System.Data.DataColumn columnAIM;
            
            private global::System.Data.DataColumn columnCREATION_USER_ID;
            
            private global::System.Data.DataColumn columnUPDATE_USER_ID;
            
            private global::System.Data.DataColumn columnVALIDATION_USER_ID;
            
            private global::System.Data.DataColumn columnPERMISSION_USER_ID;
            
            private global::System.Data.DataColumn columnPREPARATION_USER_ID;
            
            private global::System.Data.DataColumn columnDELIVERY_USER_ID;
            
            private global::System.Data.DataColumn columnR_ACCOUNT_ID;
            
            private global::System.Data.DataColumn columnR_CASH_ACCOUNT_ID;
            
            private global::System.Data.DataColumn columnR_CLIENT_BANK_ID;
            
            private global::System.Data.DataColumn columnADJUST_FLAG;
            
            private global::System.Data.DataColumn columnBEN_CASH_CMP;
            
            private global::System.Data.DataColumn columnEXPORTED;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowDeleted;
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTRow AddPAYMENTRow(string PAYMENT_CODE, short SITE_NUMBER, string CHARGE_ACC, string ACC_CODE, string DEPOSIT_CODE, short TYPE, string REFERENCE, short STATUS, decimal AMOUNT, System.DateTime BOOK_DATE, string BUDGET_CODE, string PURPOSE_LINE1, string PURPOSE_LINE2, string PURPOSE_LINE3, string PURPOSE_LINE4, string VARIOUS_LINE1, string VARIOUS_LINE2, System.DateTime CREATION_DATE, System.DateTime CREATION_TIME, System.DateTime UPDATE_DATE, System.DateTime UPDATE_TIME, System.DateTime VALIDATION_DATE, System.DateTime VALIDATION_TIME, System.DateTime PERMISSION_DATE, System.DateTime PERMISSION_TIME, System.DateTime PREPARATION_DATE, System.DateTime PREPARATION_TIME, System.DateTime DELIVERY_DATE, System.DateTime DELIVERY_TIME, System.DateTime SIGNING_DATE, System.DateTime SENDING_DATE, System.DateTime PAYMENT_DATE, short ORIGIN, string ORIGIN_TEXT, short TICKET_FLAG, short FORMAT_CODE, short REGIME_CODE, short PROTOCOL_CODE, string BENEFICIARY_CMP, string CMP_CODE, string CUR_CODE, string COUNTRY_CODE, string CLIENT_CODE, string ECO_CODE, string TRANSACTION_CODE, short RANK, short DEP_SITE_NUMBER, string CLIENT_BANK_CUR, string LINK_NUMBER, short CASH_FLAG, string CASH_CMP, string CASH_ACC, short THP_EXTRA_FLAG, byte[] ROWVERSION, string CORRESPONDENCE, string BENEFICIARY_CLIENT, System.DateTime SELL_BY_DATE, short AIM, int CREATION_USER_ID, int UPDATE_USER_ID, int VALIDATION_USER_ID, int PERMISSION_USER_ID, int PREPARATION_USER_ID, int DELIVERY_USER_ID, int R_ACCOUNT_ID, int R_CASH_ACCOUNT_ID, int R_CLIENT_BANK_ID, short ADJUST_FLAG, string BEN_CASH_CMP, short EXPORTED) {
                PAYMENTRow rowPAYMENTRow = ((PAYMENTRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        null,
                        PAYMENT_CODE,
                        SITE_NUMBER,
                        CHARGE_ACC,
                        ACC_CODE,
                        DEPOSIT_CODE,
                        TYPE,
                        REFERENCE,
                        STATUS,
                        AMOUNT,
                        BOOK_DATE,
                        BUDGET_CODE,
                        PURPOSE_LINE1,
                        PURPOSE_LINE2,
                        PURPOSE_LINE3,
                        PURPOSE_LINE4,
                        VARIOUS_LINE1,
                        VARIOUS_LINE2,
                        CREATION_DATE,
                        CREATION_TIME,
                        UPDATE_DATE,
                        UPDATE_TIME,
                        VALIDATION_DATE,
                        VALIDATION_TIME,
                        PERMISSION_DATE,
                        PERMISSION_TIME,
                        PREPARATION_DATE,
                        PREPARATION_TIME,
                        DELIVERY_DATE,
                        DELIVERY_TIME,
                        SIGNING_DATE,
                        SENDING_DATE,
                        PAYMENT_DATE,
                        ORIGIN,
                        ORIGIN_TEXT,
                        TICKET_FLAG,
                        FORMAT_CODE,
                        REGIME_CODE,
                        PROTOCOL_CODE,
                        BENEFICIARY_CMP,
                        CMP_CODE,
                        CUR_CODE,
                        COUNTRY_CODE,
                        CLIENT_CODE,
                        ECO_CODE,
                        TRANSACTION_CODE,
                        RANK,
                        DEP_SITE_NUMBER,
                        CLIENT_BANK_CUR,
                        LINK_NUMBER,
                        CASH_FLAG,
                        CASH_CMP,
                        CASH_ACC,
                        THP_EXTRA_FLAG,
                        ROWVERSION,
                        CORRESPONDENCE,
                        BENEFICIARY_CLIENT,
                        SELL_BY_DATE,
                        AIM,
                        CREATION_USER_ID,
                        UPDATE_USER_ID,
                        VALIDATION_USER_ID,
                        PERMISSION_USER_ID,
                        PREPARATION_USER_ID,
                        DELIVERY_USER_ID,
                        R_ACCOUNT_ID,
                        R_CASH_ACCOUNT_ID,
                        R_CLIENT_BANK_ID,
                        ADJUST_FLAG,
                        BEN_CASH_CMP,
                        EXPORTED};
                rowPAYMENTRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowPAYMENTRow);
                return rowPAYMENTRow;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTRow FindByPAYMENT_ID(int PAYMENT_ID) {
                return ((PAYMENTRow)(this.Rows.Find(new object[] {
                            PAYMENT_ID})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                PAYMENTDataTable cln = ((PAYMENTDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new PAYMENTDataTable();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                columnPAYMENT_ID = base.Columns["PAYMENT_ID"];
                columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                columnCHARGE_ACC = base.Columns["CHARGE_ACC"];
                columnACC_CODE = base.Columns["ACC_CODE"];
                columnDEPOSIT_CODE = base.Columns["DEPOSIT_CODE"];
                columnTYPE = base.Columns["TYPE"];
                columnREFERENCE = base.Columns["REFERENCE"];
                columnSTATUS = base.Columns["STATUS"];
                columnAMOUNT = base.Columns["AMOUNT"];
                columnBOOK_DATE = base.Columns["BOOK_DATE"];
                columnBUDGET_CODE = base.Columns["BUDGET_CODE"];
                columnPURPOSE_LINE1 = base.Columns["PURPOSE_LINE1"];
                columnPURPOSE_LINE2 = base.Columns["PURPOSE_LINE2"];
                columnPURPOSE_LINE3 = base.Columns["PURPOSE_LINE3"];
                columnPURPOSE_LINE4 = base.Columns["PURPOSE_LINE4"];
                columnVARIOUS_LINE1 = base.Columns["VARIOUS_LINE1"];
                columnVARIOUS_LINE2 = base.Columns["VARIOUS_LINE2"];
                columnCREATION_DATE = base.Columns["CREATION_DATE"];
                columnCREATION_TIME = base.Columns["CREATION_TIME"];
                columnUPDATE_DATE = base.Columns["UPDATE_DATE"];
                columnUPDATE_TIME = base.Columns["UPDATE_TIME"];
                columnVALIDATION_DATE = base.Columns["VALIDATION_DATE"];
                columnVALIDATION_TIME = base.Columns["VALIDATION_TIME"];
                columnPERMISSION_DATE = base.Columns["PERMISSION_DATE"];
                columnPERMISSION_TIME = base.Columns["PERMISSION_TIME"];
                columnPREPARATION_DATE = base.Columns["PREPARATION_DATE"];
                columnPREPARATION_TIME = base.Columns["PREPARATION_TIME"];
                columnDELIVERY_DATE = base.Columns["DELIVERY_DATE"];
                columnDELIVERY_TIME = base.Columns["DELIVERY_TIME"];
                columnSIGNING_DATE = base.Columns["SIGNING_DATE"];
                columnSENDING_DATE = base.Columns["SENDING_DATE"];
                columnPAYMENT_DATE = base.Columns["PAYMENT_DATE"];
                columnORIGIN = base.Columns["ORIGIN"];
                columnORIGIN_TEXT = base.Columns["ORIGIN_TEXT"];
                columnTICKET_FLAG = base.Columns["TICKET_FLAG"];
                columnFORMAT_CODE = base.Columns["FORMAT_CODE"];
                columnREGIME_CODE = base.Columns["REGIME_CODE"];
                columnPROTOCOL_CODE = base.Columns["PROTOCOL_CODE"];
                columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                columnCMP_CODE = base.Columns["CMP_CODE"];
                columnCUR_CODE = base.Columns["CUR_CODE"];
                columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
                columnECO_CODE = base.Columns["ECO_CODE"];
                columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                columnRANK = base.Columns["RANK"];
                columnDEP_SITE_NUMBER = base.Columns["DEP_SITE_NUMBER"];
                columnCLIENT_BANK_CUR = base.Columns["CLIENT_BANK_CUR"];
                columnLINK_NUMBER = base.Columns["LINK_NUMBER"];
                columnCASH_FLAG = base.Columns["CASH_FLAG"];
                columnCASH_CMP = base.Columns["CASH_CMP"];
                columnCASH_ACC = base.Columns["CASH_ACC"];
                columnTHP_EXTRA_FLAG = base.Columns["THP_EXTRA_FLAG"];
                columnROWVERSION = base.Columns["ROWVERSION"];
                columnCORRESPONDENCE = base.Columns["CORRESPONDENCE"];
                columnBENEFICIARY_CLIENT = base.Columns["BENEFICIARY_CLIENT"];
                columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                columnAIM = base.Columns["AIM"];
                columnCREATION_USER_ID = base.Columns["CREATION_USER_ID"];
                columnUPDATE_USER_ID = base.Columns["UPDATE_USER_ID"];
                columnVALIDATION_USER_ID = base.Columns["VALIDATION_USER_ID"];
                columnPERMISSION_USER_ID = base.Columns["PERMISSION_USER_ID"];
                columnPREPARATION_USER_ID = base.Columns["PREPARATION_USER_ID"];
                columnDELIVERY_USER_ID = base.Columns["DELIVERY_USER_ID"];
                columnR_ACCOUNT_ID = base.Columns["R_ACCOUNT_ID"];
                columnR_CASH_ACCOUNT_ID = base.Columns["R_CASH_ACCOUNT_ID"];
                columnR_CLIENT_BANK_ID = base.Columns["R_CLIENT_BANK_ID"];
                columnADJUST_FLAG = base.Columns["ADJUST_FLAG"];
                columnBEN_CASH_CMP = base.Columns["BEN_CASH_CMP"];
                columnEXPORTED = base.Columns["EXPORTED"];
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                columnPAYMENT_ID = new global::System.Data.DataColumn("PAYMENT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPAYMENT_ID);
                columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPAYMENT_CODE);
                columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnSITE_NUMBER);
                columnCHARGE_ACC = new global::System.Data.DataColumn("CHARGE_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCHARGE_ACC);
                columnACC_CODE = new global::System.Data.DataColumn("ACC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnACC_CODE);
                columnDEPOSIT_CODE = new global::System.Data.DataColumn("DEPOSIT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnDEPOSIT_CODE);
                columnTYPE = new global::System.Data.DataColumn("TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnTYPE);
                columnREFERENCE = new global::System.Data.DataColumn("REFERENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnREFERENCE);
                columnSTATUS = new global::System.Data.DataColumn("STATUS", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnSTATUS);
                columnAMOUNT = new global::System.Data.DataColumn("AMOUNT", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnAMOUNT);
                columnBOOK_DATE = new global::System.Data.DataColumn("BOOK_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnBOOK_DATE);
                columnBUDGET_CODE = new global::System.Data.DataColumn("BUDGET_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnBUDGET_CODE);
                columnPURPOSE_LINE1 = new global::System.Data.DataColumn("PURPOSE_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPURPOSE_LINE1);
                columnPURPOSE_LINE2 = new global::System.Data.DataColumn("PURPOSE_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPURPOSE_LINE2);
                columnPURPOSE_LINE3 = new global::System.Data.DataColumn("PURPOSE_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPURPOSE_LINE3);
                columnPURPOSE_LINE4 = new global::System.Data.DataColumn("PURPOSE_LINE4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPURPOSE_LINE4);
                columnVARIOUS_LINE1 = new global::System.Data.DataColumn("VARIOUS_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnVARIOUS_LINE1);
                columnVARIOUS_LINE2 = new global::System.Data.DataColumn("VARIOUS_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnVARIOUS_LINE2);
                columnCREATION_DATE = new global::System.Data.DataColumn("CREATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCREATION_DATE);
                columnCREATION_TIME = new global::System.Data.DataColumn("CREATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCREATION_TIME);
                columnUPDATE_DATE = new global::System.Data.DataColumn("UPDATE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnUPDATE_DATE);
                columnUPDATE_TIME = new global::System.Data.DataColumn("UPDATE_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnUPDATE_TIME);
                columnVALIDATION_DATE = new global::System.Data.DataColumn("VALIDATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnVALIDATION_DATE);
                columnVALIDATION_TIME = new global::System.Data.DataColumn("VALIDATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnVALIDATION_TIME);
                columnPERMISSION_DATE = new global::System.Data.DataColumn("PERMISSION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPERMISSION_DATE);
                columnPERMISSION_TIME = new global::System.Data.DataColumn("PERMISSION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPERMISSION_TIME);
                columnPREPARATION_DATE = new global::System.Data.DataColumn("PREPARATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPREPARATION_DATE);
                columnPREPARATION_TIME = new global::System.Data.DataColumn("PREPARATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPREPARATION_TIME);
                columnDELIVERY_DATE = new global::System.Data.DataColumn("DELIVERY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnDELIVERY_DATE);
                columnDELIVERY_TIME = new global::System.Data.DataColumn("DELIVERY_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnDELIVERY_TIME);
                columnSIGNING_DATE = new global::System.Data.DataColumn("SIGNING_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnSIGNING_DATE);
                columnSENDING_DATE = new global::System.Data.DataColumn("SENDING_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnSENDING_DATE);
                columnPAYMENT_DATE = new global::System.Data.DataColumn("PAYMENT_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPAYMENT_DATE);
                columnORIGIN = new global::System.Data.DataColumn("ORIGIN", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnORIGIN);
                columnORIGIN_TEXT = new global::System.Data.DataColumn("ORIGIN_TEXT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnORIGIN_TEXT);
                columnTICKET_FLAG = new global::System.Data.DataColumn("TICKET_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnTICKET_FLAG);
                columnFORMAT_CODE = new global::System.Data.DataColumn("FORMAT_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnFORMAT_CODE);
                columnREGIME_CODE = new global::System.Data.DataColumn("REGIME_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnREGIME_CODE);
                columnPROTOCOL_CODE = new global::System.Data.DataColumn("PROTOCOL_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPROTOCOL_CODE);
                columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnBENEFICIARY_CMP);
                columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCMP_CODE);
                columnCUR_CODE = new global::System.Data.DataColumn("CUR_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCUR_CODE);
                columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCOUNTRY_CODE);
                columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCLIENT_CODE);
                columnECO_CODE = new global::System.Data.DataColumn("ECO_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnECO_CODE);
                columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnTRANSACTION_CODE);
                columnRANK = new global::System.Data.DataColumn("RANK", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnRANK);
                columnDEP_SITE_NUMBER = new global::System.Data.DataColumn("DEP_SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnDEP_SITE_NUMBER);
                columnCLIENT_BANK_CUR = new global::System.Data.DataColumn("CLIENT_BANK_CUR", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCLIENT_BANK_CUR);
                columnLINK_NUMBER = new global::System.Data.DataColumn("LINK_NUMBER", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnLINK_NUMBER);
                columnCASH_FLAG = new global::System.Data.DataColumn("CASH_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCASH_FLAG);
                columnCASH_CMP = new global::System.Data.DataColumn("CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCASH_CMP);
                columnCASH_ACC = new global::System.Data.DataColumn("CASH_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCASH_ACC);
                columnTHP_EXTRA_FLAG = new global::System.Data.DataColumn("THP_EXTRA_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnTHP_EXTRA_FLAG);
                columnROWVERSION = new global::System.Data.DataColumn("ROWVERSION", typeof(byte[]), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnROWVERSION);
                columnCORRESPONDENCE = new global::System.Data.DataColumn("CORRESPONDENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCORRESPONDENCE);
                columnBENEFICIARY_CLIENT = new global::System.Data.DataColumn("BENEFICIARY_CLIENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnBENEFICIARY_CLIENT);
                columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnSELL_BY_DATE);
                columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnAIM);
                columnCREATION_USER_ID = new global::System.Data.DataColumn("CREATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnCREATION_USER_ID);
                columnUPDATE_USER_ID = new global::System.Data.DataColumn("UPDATE_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnUPDATE_USER_ID);
                columnVALIDATION_USER_ID = new global::System.Data.DataColumn("VALIDATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnVALIDATION_USER_ID);
                columnPERMISSION_USER_ID = new global::System.Data.DataColumn("PERMISSION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPERMISSION_USER_ID);
                columnPREPARATION_USER_ID = new global::System.Data.DataColumn("PREPARATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnPREPARATION_USER_ID);
                columnDELIVERY_USER_ID = new global::System.Data.DataColumn("DELIVERY_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnDELIVERY_USER_ID);
                columnR_ACCOUNT_ID = new global::System.Data.DataColumn("R_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnR_ACCOUNT_ID);
                columnR_CASH_ACCOUNT_ID = new global::System.Data.DataColumn("R_CASH_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnR_CASH_ACCOUNT_ID);
                columnR_CLIENT_BANK_ID = new global::System.Data.DataColumn("R_CLIENT_BANK_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnR_CLIENT_BANK_ID);
                columnADJUST_FLAG = new global::System.Data.DataColumn("ADJUST_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnADJUST_FLAG);
                columnBEN_CASH_CMP = new global::System.Data.DataColumn("BEN_CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnBEN_CASH_CMP);
                columnEXPORTED = new global::System.Data.DataColumn("EXPORTED", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(columnEXPORTED);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                columnPAYMENT_ID}, true));
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint2", new global::System.Data.DataColumn[] {
                                columnPAYMENT_CODE}, false));
                columnPAYMENT_ID.AutoIncrement = true;
                columnPAYMENT_ID.AutoIncrementSeed = -1;
                columnPAYMENT_ID.AutoIncrementStep = -1;
                columnPAYMENT_ID.AllowDBNull = false;
                columnPAYMENT_ID.Unique = true;
                columnPAYMENT_CODE.AllowDBNull = false;
                columnPAYMENT_CODE.Unique = true;
                columnPAYMENT_CODE.MaxLength = 13;
                columnSITE_NUMBER.AllowDBNull = false;
                columnCHARGE_ACC.MaxLength = 10;
                columnACC_CODE.MaxLength = 10;
                columnDEPOSIT_CODE.MaxLength = 13;
                columnREFERENCE.MaxLength = 35;
                columnBUDGET_CODE.MaxLength = 10;
                columnPURPOSE_LINE1.MaxLength = 35;
                columnPURPOSE_LINE2.MaxLength = 35;
                columnPURPOSE_LINE3.MaxLength = 35;
                columnPURPOSE_LINE4.MaxLength = 35;
                columnVARIOUS_LINE1.MaxLength = 70;
                columnVARIOUS_LINE2.MaxLength = 70;
                columnORIGIN_TEXT.MaxLength = 35;
                columnBENEFICIARY_CMP.MaxLength = 8;
                columnCMP_CODE.MaxLength = 8;
                columnCUR_CODE.MaxLength = 3;
                columnCOUNTRY_CODE.MaxLength = 3;
                columnCLIENT_CODE.MaxLength = 10;
                columnECO_CODE.MaxLength = 8;
                columnTRANSACTION_CODE.MaxLength = 4;
                columnCLIENT_BANK_CUR.MaxLength = 3;
                columnLINK_NUMBER.MaxLength = 10;
                columnCASH_CMP.MaxLength = 8;
                columnCASH_ACC.MaxLength = 10;
                columnROWVERSION.ReadOnly = true;
                columnCORRESPONDENCE.MaxLength = 30;
                columnBENEFICIARY_CLIENT.MaxLength = 10;
                columnBEN_CASH_CMP.MaxLength = 8;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTRow NewPAYMENTRow() {
                return ((PAYMENTRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new PAYMENTRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(PAYMENTRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTDataTable() {
                this.TableName = "PAYMENT";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn PAYMENT_CODEColumn {
                get {
                    return this.columnPAYMENT_CODE;
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.PAYMENTRowChanged != null)) {
                    this.PAYMENTRowChanged(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.PAYMENTRowChanging != null)) {
                    this.PAYMENTRowChanging(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.PAYMENTRowDeleted != null)) {
                    this.PAYMENTRowDeleted(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.PAYMENTRowDeleting != null)) {
                    this.PAYMENTRowDeleting(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemovePAYMENTRow(PAYMENTRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsInternationalTransfers ds = new dsInternationalTransfers();
                global::System.Xml.Schema.XmlSchemaAny any1 = new global::System.Xml.Schema.XmlSchemaAny();
                any1.Namespace = "http://www.w3.org/2001/XMLSchema";
                any1.MinOccurs = new decimal(0);
                any1.MaxOccurs = decimal.MaxValue;
                any1.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any1);
                global::System.Xml.Schema.XmlSchemaAny any2 = new global::System.Xml.Schema.XmlSchemaAny();
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1";
                any2.MinOccurs = new decimal(1);
                any2.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any2);
                global::System.Xml.Schema.XmlSchemaAttribute attribute1 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute1.Name = "namespace";
                attribute1.FixedValue = ds.Namespace;
                type.Attributes.Add(attribute1);
                global::System.Xml.Schema.XmlSchemaAttribute attribute2 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute2.Name = "tableTypeName";
                attribute2.FixedValue = "PAYMENTDataTable";
                type.Attributes.Add(attribute2);
                type.Particle = sequence;
                global::System.Xml.Schema.XmlSchema dsSchema = ds.GetSchemaSerializable();
                if ((xs.Contains(dsSchema.TargetNamespace) == false)) {
                    xs.Add(dsSchema);
                }
                return type;
            }
        }
        
        private PAYMENTDataTable tablePAYMENT;
        
        private INTERNAT_TRANSFERDataTable tableINTERNAT_TRANSFER;
        
        private PAYMENT_SEALINGDataTable tablePAYMENT_SEALING;
        
        private global::System.Data.DataRelation relationPAYMENT_INTERNAT_TRANSFER;
        
        private global::System.Data.DataRelation relationPAYMENT_PAYMENT_SEALING;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsInternationalTransfers() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public PAYMENTDataTable PAYMENT {
            get {
                return this.tablePAYMENT;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public INTERNAT_TRANSFERDataTable INTERNAT_TRANSFER {
            get {
                return this.tableINTERNAT_TRANSFER;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public PAYMENT_SEALINGDataTable PAYMENT_SEALING {
            get {
                return this.tablePAYMENT_SEALING;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsInternationalTransfers cln = ((dsInternationalTransfers)(base.Clone()));
            cln.InitVars();
            return cln;
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        protected override global::System.Xml.Schema.XmlSchema GetSchemaSerializable() {
            global::System.IO.MemoryStream stream = new global::System.IO.MemoryStream();
            this.WriteXmlSchema(new global::System.Xml.XmlTextWriter(stream, null));
            stream.Position = 0;
            return global::System.Xml.Schema.XmlSchema.Read(new global::System.Xml.XmlTextReader(stream), null);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        internal void InitVars() {
            this.InitVars(true);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        internal void InitVars(bool initTable) {
            this.tablePAYMENT = ((PAYMENTDataTable)(base.Tables["PAYMENT"]));
            if ((initTable == true)) {
                if ((this.tablePAYMENT != null)) {
                    this.tablePAYMENT.InitVars();
                }
            }
            this.tableINTERNAT_TRANSFER = ((INTERNAT_TRANSFERDataTable)(base.Tables["INTERNAT_TRANSFER"]));
            if ((initTable == true)) {
                if ((this.tableINTERNAT_TRANSFER != null)) {
                    this.tableINTERNAT_TRANSFER.InitVars();
                }
            }
            this.tablePAYMENT_SEALING = ((PAYMENT_SEALINGDataTable)(base.Tables["PAYMENT_SEALING"]));
            if ((initTable == true)) {
                if ((this.tablePAYMENT_SEALING != null)) {
                    this.tablePAYMENT_SEALING.InitVars();
                }
            }
            this.relationPAYMENT_INTERNAT_TRANSFER = this.Relations["PAYMENT_INTERNAT_TRANSFER"];
            this.relationPAYMENT_PAYMENT_SEALING = this.Relations["PAYMENT_PAYMENT_SEALING"];
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsInternationalTransfers";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsInternationalTransfers.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tablePAYMENT = new PAYMENTDataTable();
            base.Tables.Add(this.tablePAYMENT);
            this.tableINTERNAT_TRANSFER = new INTERNAT_TRANSFERDataTable();
            base.Tables.Add(this.tableINTERNAT_TRANSFER);
            this.tablePAYMENT_SEALING = new PAYMENT_SEALINGDataTable();
            base.Tables.Add(this.tablePAYMENT_SEALING);
            this.relationPAYMENT_INTERNAT_TRANSFER = new global::System.Data.DataRelation("PAYMENT_INTERNAT_TRANSFER", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tableINTERNAT_TRANSFER.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_INTERNAT_TRANSFER);
            this.relationPAYMENT_PAYMENT_SEALING = new global::System.Data.DataRelation("PAYMENT_PAYMENT_SEALING", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tablePAYMENT_SEALING.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_PAYMENT_SEALING);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsInternationalTransfers ds = new dsInternationalTransfers();
            global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
            global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
            global::System.Xml.Schema.XmlSchemaAny any = new global::System.Xml.Schema.XmlSchemaAny();
            any.Namespace = ds.Namespace;
            sequence.Items.Add(any);
            type.Particle = sequence;
            global::System.Xml.Schema.XmlSchema dsSchema = ds.GetSchemaSerializable();
            if ((xs.Contains(dsSchema.TargetNamespace) == false)) {
                xs.Add(dsSchema);
            }
            return type;
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void PAYMENTRowChangeEventHandler(object sender, PAYMENTRowChangeEvent e);

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void INTERNAT_TRANSFERRowChangeEventHandler(object sender, INTERNAT_TRANSFERRowChangeEvent e);

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void PAYMENT_SEALINGRowChangeEventHandler(object sender, PAYMENT_SEALINGRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class PAYMENT_SEALINGDataTable : global::System.Data.TypedTableBase<PAYMENT_SEALINGRow> {

            
            private global::System.Data.DataColumn columnPAYMENT_SEALING_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnSEALING_KEY;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENT_SEALINGRowChangeEventHandler PAYMENT_SEALINGRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENT_SEALINGRowChangeEventHandler PAYMENT_SEALINGRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENT_SEALINGRowChangeEventHandler PAYMENT_SEALINGRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENT_SEALINGRowChangeEventHandler PAYMENT_SEALINGRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENT_SEALINGDataTable() {
                this.TableName = "PAYMENT_SEALING";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn PAYMENT_CODEColumn {
                get {
                    return this.columnPAYMENT_CODE;
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                PAYMENT_SEALINGDataTable cln = ((PAYMENT_SEALINGDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new PAYMENT_SEALINGDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnPAYMENT_SEALING_ID = base.Columns["PAYMENT_SEALING_ID"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnSEALING_KEY = base.Columns["SEALING_KEY"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnPAYMENT_SEALING_ID = new global::System.Data.DataColumn("PAYMENT_SEALING_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_SEALING_ID);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnSEALING_KEY = new global::System.Data.DataColumn("SEALING_KEY", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSEALING_KEY);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_SEALING_ID}, true));
                this.columnPAYMENT_SEALING_ID.AutoIncrement = true;
                this.columnPAYMENT_SEALING_ID.AutoIncrementSeed = -1;
                this.columnPAYMENT_SEALING_ID.AutoIncrementStep = -1;
                this.columnPAYMENT_SEALING_ID.AllowDBNull = false;
                this.columnPAYMENT_SEALING_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnSITE_NUMBER.AllowDBNull = false;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENT_SEALINGRow NewPAYMENT_SEALINGRow() {
                return ((PAYMENT_SEALINGRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new PAYMENT_SEALINGRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(PAYMENT_SEALINGRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.PAYMENT_SEALINGRowChanged != null)) {
                    this.PAYMENT_SEALINGRowChanged(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.PAYMENT_SEALINGRowChanging != null)) {
                    this.PAYMENT_SEALINGRowChanging(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.PAYMENT_SEALINGRowDeleted != null)) {
                    this.PAYMENT_SEALINGRowDeleted(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.PAYMENT_SEALINGRowDeleting != null)) {
                    this.PAYMENT_SEALINGRowDeleting(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemovePAYMENT_SEALINGRow(PAYMENT_SEALINGRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsInternationalTransfers ds = new dsInternationalTransfers();
                global::System.Xml.Schema.XmlSchemaAny any1 = new global::System.Xml.Schema.XmlSchemaAny();
                any1.Namespace = "http://www.w3.org/2001/XMLSchema";
                any1.MinOccurs = new decimal(0);
                any1.MaxOccurs = decimal.MaxValue;
                any1.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any1);
                global::System.Xml.Schema.XmlSchemaAny any2 = new global::System.Xml.Schema.XmlSchemaAny();
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1";
                any2.MinOccurs = new decimal(1);
                any2.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any2);
                global::System.Xml.Schema.XmlSchemaAttribute attribute1 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute1.Name = "namespace";
                attribute1.FixedValue = ds.Namespace;
                type.Attributes.Add(attribute1);
                global::System.Xml.Schema.XmlSchemaAttribute attribute2 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute2.Name = "tableTypeName";
                attribute2.FixedValue = "PAYMENT_SEALINGDataTable";
                type.Attributes.Add(attribute2);
                type.Particle = sequence;
                global::System.Xml.Schema.XmlSchema dsSchema = ds.GetSchemaSerializable();
                if ((xs.Contains(dsSchema.TargetNamespace) == false)) {
                    xs.Add(dsSchema);
                }
                return type;
            }
        }

        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class PAYMENTRow : global::System.Data.DataRow {
            
            private PAYMENTDataTable tablePAYMENT;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal PAYMENTRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablePAYMENT = ((PAYMENTDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class INTERNAT_TRANSFERRow : global::System.Data.DataRow {
            
            private INTERNAT_TRANSFERDataTable tableINTERNAT_TRANSFER;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal INTERNAT_TRANSFERRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableINTERNAT_TRANSFER = ((INTERNAT_TRANSFERDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class PAYMENT_SEALINGRow : global::System.Data.DataRow {
            
            private PAYMENT_SEALINGDataTable tablePAYMENT_SEALING;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal PAYMENT_SEALINGRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablePAYMENT_SEALING = ((PAYMENT_SEALINGDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class PAYMENTRowChangeEvent : global::System.EventArgs {
            
            private PAYMENTRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTRowChangeEvent(PAYMENTRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENTRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class INTERNAT_TRANSFERRowChangeEvent : global::System.EventArgs {
            
            private INTERNAT_TRANSFERRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRowChangeEvent(INTERNAT_TRANSFERRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class PAYMENT_SEALINGRowChangeEvent : global::System.EventArgs {
            
            private PAYMENT_SEALINGRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENT_SEALINGRowChangeEvent(PAYMENT_SEALINGRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public PAYMENT_SEALINGRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
    }
}

#pragma warning restore 1591
