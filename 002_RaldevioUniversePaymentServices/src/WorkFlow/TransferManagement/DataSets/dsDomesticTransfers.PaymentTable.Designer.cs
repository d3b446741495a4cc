#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsDomesticTransfers : global::System.Data.DataSet {
        public partial class PAYMENTDataTable : global::System.Data.TypedTableBase<PAYMENTRow> {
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
                this.columnPAYMENT_ID = base.Columns["PAYMENT_ID"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnCHARGE_ACC = base.Columns["CHARGE_ACC"];
                this.columnACC_CODE = base.Columns["ACC_CODE"];
                this.columnDEPOSIT_CODE = base.Columns["DEPOSIT_CODE"];
                this.columnTYPE = base.Columns["TYPE"];
                this.columnREFERENCE = base.Columns["REFERENCE"];
                this.columnSTATUS = base.Columns["STATUS"];
                this.columnAMOUNT = base.Columns["AMOUNT"];
                this.columnBOOK_DATE = base.Columns["BOOK_DATE"];
                this.columnBUDGET_CODE = base.Columns["BUDGET_CODE"];
                this.columnPURPOSE_LINE1 = base.Columns["PURPOSE_LINE1"];
                this.columnPURPOSE_LINE2 = base.Columns["PURPOSE_LINE2"];
                this.columnPURPOSE_LINE3 = base.Columns["PURPOSE_LINE3"];
                this.columnPURPOSE_LINE4 = base.Columns["PURPOSE_LINE4"];
                this.columnVARIOUS_LINE1 = base.Columns["VARIOUS_LINE1"];
                this.columnVARIOUS_LINE2 = base.Columns["VARIOUS_LINE2"];
                this.columnCREATION_DATE = base.Columns["CREATION_DATE"];
                this.columnCREATION_TIME = base.Columns["CREATION_TIME"];
                this.columnUPDATE_DATE = base.Columns["UPDATE_DATE"];
                this.columnUPDATE_TIME = base.Columns["UPDATE_TIME"];
                this.columnVALIDATION_DATE = base.Columns["VALIDATION_DATE"];
                this.columnVALIDATION_TIME = base.Columns["VALIDATION_TIME"];
                this.columnPERMISSION_DATE = base.Columns["PERMISSION_DATE"];
                this.columnPERMISSION_TIME = base.Columns["PERMISSION_TIME"];
                this.columnPREPARATION_DATE = base.Columns["PREPARATION_DATE"];
                this.columnPREPARATION_TIME = base.Columns["PREPARATION_TIME"];
                this.columnDELIVERY_DATE = base.Columns["DELIVERY_DATE"];
                this.columnDELIVERY_TIME = base.Columns["DELIVERY_TIME"];
                this.columnSIGNING_DATE = base.Columns["SIGNING_DATE"];
                this.columnSENDING_DATE = base.Columns["SENDING_DATE"];
                this.columnPAYMENT_DATE = base.Columns["PAYMENT_DATE"];
                this.columnORIGIN = base.Columns["ORIGIN"];
                this.columnORIGIN_TEXT = base.Columns["ORIGIN_TEXT"];
                this.columnTICKET_FLAG = base.Columns["TICKET_FLAG"];
                this.columnFORMAT_CODE = base.Columns["FORMAT_CODE"];
                this.columnREGIME_CODE = base.Columns["REGIME_CODE"];
                this.columnPROTOCOL_CODE = base.Columns["PROTOCOL_CODE"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                this.columnCMP_CODE = base.Columns["CMP_CODE"];
                this.columnCUR_CODE = base.Columns["CUR_CODE"];
                this.columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                this.columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
                this.columnECO_CODE = base.Columns["ECO_CODE"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnRANK = base.Columns["RANK"];
                this.columnDEP_SITE_NUMBER = base.Columns["DEP_SITE_NUMBER"];
                this.columnCLIENT_BANK_CUR = base.Columns["CLIENT_BANK_CUR"];
                this.columnLINK_NUMBER = base.Columns["LINK_NUMBER"];
                this.columnCASH_FLAG = base.Columns["CASH_FLAG"];
                this.columnCASH_CMP = base.Columns["CASH_CMP"];
                this.columnCASH_ACC = base.Columns["CASH_ACC"];
                this.columnTHP_EXTRA_FLAG = base.Columns["THP_EXTRA_FLAG"];
                this.columnROWVERSION = base.Columns["ROWVERSION"];
                this.columnCORRESPONDENCE = base.Columns["CORRESPONDENCE"];
                this.columnBENEFICIARY_CLIENT = base.Columns["BENEFICIARY_CLIENT"];
                this.columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                this.columnAIM = base.Columns["AIM"];
                this.columnCREATION_USER_ID = base.Columns["CREATION_USER_ID"];
                this.columnUPDATE_USER_ID = base.Columns["UPDATE_USER_ID"];
                this.columnVALIDATION_USER_ID = base.Columns["VALIDATION_USER_ID"];
                this.columnPERMISSION_USER_ID = base.Columns["PERMISSION_USER_ID"];
                this.columnPREPARATION_USER_ID = base.Columns["PREPARATION_USER_ID"];
                this.columnDELIVERY_USER_ID = base.Columns["DELIVERY_USER_ID"];
                this.columnR_ACCOUNT_ID = base.Columns["R_ACCOUNT_ID"];
                this.columnR_CASH_ACCOUNT_ID = base.Columns["R_CASH_ACCOUNT_ID"];
                this.columnR_CLIENT_BANK_ID = base.Columns["R_CLIENT_BANK_ID"];
                this.columnADJUST_FLAG = base.Columns["ADJUST_FLAG"];
                this.columnBEN_CASH_CMP = base.Columns["BEN_CASH_CMP"];
                this.columnEXPORTED = base.Columns["EXPORTED"];
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnPAYMENT_ID = new global::System.Data.DataColumn("PAYMENT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_ID);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnCHARGE_ACC = new global::System.Data.DataColumn("CHARGE_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_ACC);
                this.columnACC_CODE = new global::System.Data.DataColumn("ACC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACC_CODE);
                this.columnDEPOSIT_CODE = new global::System.Data.DataColumn("DEPOSIT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEPOSIT_CODE);
                this.columnTYPE = new global::System.Data.DataColumn("TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTYPE);
                this.columnREFERENCE = new global::System.Data.DataColumn("REFERENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnREFERENCE);
                this.columnSTATUS = new global::System.Data.DataColumn("STATUS", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSTATUS);
                this.columnAMOUNT = new global::System.Data.DataColumn("AMOUNT", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAMOUNT);
                this.columnBOOK_DATE = new global::System.Data.DataColumn("BOOK_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBOOK_DATE);
                this.columnBUDGET_CODE = new global::System.Data.DataColumn("BUDGET_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBUDGET_CODE);
                this.columnPURPOSE_LINE1 = new global::System.Data.DataColumn("PURPOSE_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE1);
                this.columnPURPOSE_LINE2 = new global::System.Data.DataColumn("PURPOSE_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE2);
                this.columnPURPOSE_LINE3 = new global::System.Data.DataColumn("PURPOSE_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE3);
                this.columnPURPOSE_LINE4 = new global::System.Data.DataColumn("PURPOSE_LINE4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE4);
                this.columnVARIOUS_LINE1 = new global::System.Data.DataColumn("VARIOUS_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE1);
                this.columnVARIOUS_LINE2 = new global::System.Data.DataColumn("VARIOUS_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE2);
                this.columnCREATION_DATE = new global::System.Data.DataColumn("CREATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCREATION_DATE);
                this.columnCREATION_TIME = new global::System.Data.DataColumn("CREATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCREATION_TIME);
                this.columnUPDATE_DATE = new global::System.Data.DataColumn("UPDATE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUPDATE_DATE);
                this.columnUPDATE_TIME = new global::System.Data.DataColumn("UPDATE_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUPDATE_TIME);
                this.columnVALIDATION_DATE = new global::System.Data.DataColumn("VALIDATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVALIDATION_DATE);
                this.columnVALIDATION_TIME = new global::System.Data.DataColumn("VALIDATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVALIDATION_TIME);
                this.columnPERMISSION_DATE = new global::System.Data.DataColumn("PERMISSION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPERMISSION_DATE);
                this.columnPERMISSION_TIME = new global::System.Data.DataColumn("PERMISSION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPERMISSION_TIME);
                this.columnPREPARATION_DATE = new global::System.Data.DataColumn("PREPARATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPREPARATION_DATE);
                this.columnPREPARATION_TIME = new global::System.Data.DataColumn("PREPARATION_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPREPARATION_TIME);
                this.columnDELIVERY_DATE = new global::System.Data.DataColumn("DELIVERY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDELIVERY_DATE);
                this.columnDELIVERY_TIME = new global::System.Data.DataColumn("DELIVERY_TIME", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDELIVERY_TIME);
                this.columnSIGNING_DATE = new global::System.Data.DataColumn("SIGNING_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSIGNING_DATE);
                this.columnSENDING_DATE = new global::System.Data.DataColumn("SENDING_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSENDING_DATE);
                this.columnPAYMENT_DATE = new global::System.Data.DataColumn("PAYMENT_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_DATE);
                this.columnORIGIN = new global::System.Data.DataColumn("ORIGIN", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnORIGIN);
                this.columnORIGIN_TEXT = new global::System.Data.DataColumn("ORIGIN_TEXT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnORIGIN_TEXT);
                this.columnTICKET_FLAG = new global::System.Data.DataColumn("TICKET_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTICKET_FLAG);
                this.columnFORMAT_CODE = new global::System.Data.DataColumn("FORMAT_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFORMAT_CODE);
                this.columnREGIME_CODE = new global::System.Data.DataColumn("REGIME_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnREGIME_CODE);
                this.columnPROTOCOL_CODE = new global::System.Data.DataColumn("PROTOCOL_CODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPROTOCOL_CODE);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
                this.columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_CODE);
                this.columnCUR_CODE = new global::System.Data.DataColumn("CUR_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_CODE);
                this.columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOUNTRY_CODE);
                this.columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_CODE);
                this.columnECO_CODE = new global::System.Data.DataColumn("ECO_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnECO_CODE);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnRANK = new global::System.Data.DataColumn("RANK", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRANK);
                this.columnDEP_SITE_NUMBER = new global::System.Data.DataColumn("DEP_SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEP_SITE_NUMBER);
                this.columnCLIENT_BANK_CUR = new global::System.Data.DataColumn("CLIENT_BANK_CUR", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_BANK_CUR);
                this.columnLINK_NUMBER = new global::System.Data.DataColumn("LINK_NUMBER", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLINK_NUMBER);
                this.columnCASH_FLAG = new global::System.Data.DataColumn("CASH_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_FLAG);
                this.columnCASH_CMP = new global::System.Data.DataColumn("CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_CMP);
                this.columnCASH_ACC = new global::System.Data.DataColumn("CASH_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_ACC);
                this.columnTHP_EXTRA_FLAG = new global::System.Data.DataColumn("THP_EXTRA_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_EXTRA_FLAG);
                this.columnROWVERSION = new global::System.Data.DataColumn("ROWVERSION", typeof(byte[]), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnROWVERSION);
                this.columnCORRESPONDENCE = new global::System.Data.DataColumn("CORRESPONDENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCORRESPONDENCE);
                this.columnBENEFICIARY_CLIENT = new global::System.Data.DataColumn("BENEFICIARY_CLIENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CLIENT);
                this.columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSELL_BY_DATE);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.columnCREATION_USER_ID = new global::System.Data.DataColumn("CREATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCREATION_USER_ID);
                this.columnUPDATE_USER_ID = new global::System.Data.DataColumn("UPDATE_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUPDATE_USER_ID);
                this.columnVALIDATION_USER_ID = new global::System.Data.DataColumn("VALIDATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVALIDATION_USER_ID);
                this.columnPERMISSION_USER_ID = new global::System.Data.DataColumn("PERMISSION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPERMISSION_USER_ID);
                this.columnPREPARATION_USER_ID = new global::System.Data.DataColumn("PREPARATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPREPARATION_USER_ID);
                this.columnDELIVERY_USER_ID = new global::System.Data.DataColumn("DELIVERY_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDELIVERY_USER_ID);
                this.columnR_ACCOUNT_ID = new global::System.Data.DataColumn("R_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_ACCOUNT_ID);
                this.columnR_CASH_ACCOUNT_ID = new global::System.Data.DataColumn("R_CASH_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CASH_ACCOUNT_ID);
                this.columnR_CLIENT_BANK_ID = new global::System.Data.DataColumn("R_CLIENT_BANK_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CLIENT_BANK_ID);
                this.columnADJUST_FLAG = new global::System.Data.DataColumn("ADJUST_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADJUST_FLAG);
                this.columnBEN_CASH_CMP = new global::System.Data.DataColumn("BEN_CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_CASH_CMP);
                this.columnEXPORTED = new global::System.Data.DataColumn("EXPORTED", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXPORTED);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_ID}, true));
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint2", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_CODE}, false));
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint3", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_CODE,
                                this.columnSITE_NUMBER}, false));
                this.columnPAYMENT_ID.AutoIncrement = true;
                this.columnPAYMENT_ID.AutoIncrementSeed = -1;
                this.columnPAYMENT_ID.AutoIncrementStep = -1;
                this.columnPAYMENT_ID.AllowDBNull = false;
                this.columnPAYMENT_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.Unique = true;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnSITE_NUMBER.AllowDBNull = false;
                this.columnCHARGE_ACC.MaxLength = 10;
                this.columnACC_CODE.MaxLength = 10;
                this.columnDEPOSIT_CODE.MaxLength = 13;
                this.columnREFERENCE.MaxLength = 35;
                this.columnBUDGET_CODE.MaxLength = 10;
                this.columnPURPOSE_LINE1.MaxLength = 35;
                this.columnPURPOSE_LINE2.MaxLength = 35;
                this.columnPURPOSE_LINE3.MaxLength = 35;
                this.columnPURPOSE_LINE4.MaxLength = 35;
                this.columnVARIOUS_LINE1.MaxLength = 70;
                this.columnVARIOUS_LINE2.MaxLength = 70;
                this.columnORIGIN_TEXT.MaxLength = 35;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnCMP_CODE.MaxLength = 8;
                this.columnCUR_CODE.MaxLength = 3;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnCLIENT_CODE.MaxLength = 10;
                this.columnECO_CODE.MaxLength = 8;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnCLIENT_BANK_CUR.MaxLength = 3;
                this.columnLINK_NUMBER.MaxLength = 10;
                this.columnCASH_CMP.MaxLength = 8;
                this.columnCASH_ACC.MaxLength = 10;
                this.columnROWVERSION.ReadOnly = true;
                this.columnCORRESPONDENCE.MaxLength = 30;
                this.columnBENEFICIARY_CLIENT.MaxLength = 10;
                this.columnBEN_CASH_CMP.MaxLength = 8;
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
                dsDomesticTransfers ds = new dsDomesticTransfers();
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
    }
}

#pragma warning restore 1591
