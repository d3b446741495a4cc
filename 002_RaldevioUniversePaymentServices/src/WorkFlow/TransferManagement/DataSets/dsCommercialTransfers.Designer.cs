namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCommercialTransfers")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCommercialTransfers : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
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
            
            private global::System.Data.DataColumn columnBEN_CASH_CMP;
            
            private global::System.Data.DataColumn columnADJUST_FLAG;
            
            private global::System.Data.DataColumn columnEXPORTED;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event PAYMENTRowChangeEventHandler PAYMENTRowDeleted;
            /// <summary>
            /// Looks up each typed column field by name in the current Columns collection. Each
            /// name must match the one given in InitClass exactly. The string indexer returns null
            /// for a name that is not found, so a renamed column leaves its field null and the
            /// first typed access to it fails.
            /// </summary>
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
                this.columnBEN_CASH_CMP = base.Columns["BEN_CASH_CMP"];
                this.columnADJUST_FLAG = base.Columns["ADJUST_FLAG"];
                this.columnEXPORTED = base.Columns["EXPORTED"];
            }
            
            /// <summary>
            /// Creates every column and then applies constraints and limits. The constraints refer
            /// to columnPAYMENT_ID and columnPAYMENT_CODE, so those columns must be created and
            /// added before the Constraints.Add calls.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                // All of the workflow columns (creation, update, validation, permission,
                // preparation and delivery) are stored as a separate date column and time column,
                // and both are typed DateTime. Reading a value therefore has to combine the two
                // columns.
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
                // AMOUNT is a decimal, so values are kept exactly in base ten and do not pick up
                // binary rounding.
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
                // The short-typed codes and flags such as ORIGIN, TYPE, STATUS and the *_FLAG
                // columns accept only values from -32768 to 32767. A value outside that range
                // cannot be converted and is rejected.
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
                this.columnBEN_CASH_CMP = new global::System.Data.DataColumn("BEN_CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_CASH_CMP);
                this.columnADJUST_FLAG = new global::System.Data.DataColumn("ADJUST_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADJUST_FLAG);
                this.columnEXPORTED = new global::System.Data.DataColumn("EXPORTED", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXPORTED);
                // Constraint1 is marked as the primary key, so PAYMENT_ID becomes the table's
                // PrimaryKey and Rows.Find works on it. Adding a second row with the same
                // PAYMENT_ID throws a ConstraintException.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_ID}, true));
                // Constraint2 makes PAYMENT_CODE unique without making it the primary key. Two
                // rows with the same code cannot both be in the table.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint2", new global::System.Data.DataColumn[] {
                                this.columnPAYMENT_CODE}, false));
                // With seed -1 and step -1, new rows receive PAYMENT_ID values -1, -2, -3
                // and so on inside this table. These values exist only in memory until the store
                // supplies its own.
                this.columnPAYMENT_ID.AutoIncrement = true;
                this.columnPAYMENT_ID.AutoIncrementSeed = -1;
                this.columnPAYMENT_ID.AutoIncrementStep = -1;
                // PAYMENT_ID, PAYMENT_CODE, SITE_NUMBER and EXPORTED must each hold a value before
                // a row is added. A row left as DBNull in any of them throws
                // NoNullAllowedException on Rows.Add.
                this.columnPAYMENT_ID.AllowDBNull = false;
                this.columnPAYMENT_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.Unique = true;
                // A string longer than MaxLength throws ArgumentException when assigned. For
                // example, a 14-character PAYMENT_CODE is rejected because the limit is 13. Every
                // other string column that has a limit below behaves the same way.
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
                // The two VARIOUS lines allow 70 characters, twice the 35 allowed for each PURPOSE
                // line, REFERENCE and ORIGIN_TEXT.
                this.columnVARIOUS_LINE1.MaxLength = 70;
                this.columnVARIOUS_LINE2.MaxLength = 70;
                this.columnORIGIN_TEXT.MaxLength = 35;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnCMP_CODE.MaxLength = 8;
                // CUR_CODE, COUNTRY_CODE and CLIENT_BANK_CUR accept at most 3 characters, so a
                // 4-character value such as "ABCD" throws when assigned.
                this.columnCUR_CODE.MaxLength = 3;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnCLIENT_CODE.MaxLength = 10;
                this.columnECO_CODE.MaxLength = 8;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnCLIENT_BANK_CUR.MaxLength = 3;
                this.columnLINK_NUMBER.MaxLength = 10;
                this.columnCASH_CMP.MaxLength = 8;
                this.columnCASH_ACC.MaxLength = 10;
                // ROWVERSION is a byte array that cannot be changed once the row is in the table;
                // assigning it throws ReadOnlyException. Values still arrive through loading.
                this.columnROWVERSION.ReadOnly = true;
                this.columnCORRESPONDENCE.MaxLength = 30;
                this.columnBENEFICIARY_CLIENT.MaxLength = 10;
                this.columnBEN_CASH_CMP.MaxLength = 8;
                // EXPORTED is a required short with no default, so code that builds rows by hand
                // must set it before adding them.
                this.columnEXPORTED.AllowDBNull = false;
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
            
            /// <summary>
            /// The base handler runs first, so untyped RowChanged subscribers are notified before
            /// the typed PAYMENTRowChanged event fires. If the typed event has no subscribers,
            /// nothing more happens.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.PAYMENTRowChanged != null)) {
                    this.PAYMENTRowChanged(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Called before the change is committed. An exception thrown by a base or typed
            /// subscriber here cancels the pending change.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.PAYMENTRowChanging != null)) {
                    this.PAYMENTRowChanging(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Raised after deletion. Once AcceptChanges has run, the row's current values can no
            /// longer be read.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.PAYMENTRowDeleted != null)) {
                    this.PAYMENTRowDeleted(this, new PAYMENTRowChangeEvent(((PAYMENTRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Raised before deletion, while the row's values can still be read. A handler that
            /// throws here stops the delete.
            /// </summary>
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
            
            /// <summary>
            /// Called through XmlSchemaProviderAttribute on the table type. It returns a complex
            /// type whose content is any XML Schema element followed by a diffgram element, and it
            /// makes sure the dataset schema is registered in the given set.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                // A new dataset is built only to read its Namespace and serializable schema; it
                // does not share rows with any live instance.
                dsCommercialTransfers ds = new dsCommercialTransfers();
                // The table content is described as an unrestricted schema section (zero or more
                // elements) with lax validation, because the real column layout comes from the
                // dataset schema.
                global::System.Xml.Schema.XmlSchemaAny any1 = new global::System.Xml.Schema.XmlSchemaAny();
                any1.Namespace = "http://www.w3.org/2001/XMLSchema";
                any1.MinOccurs = new decimal(0);
                any1.MaxOccurs = decimal.MaxValue;
                any1.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any1);
                // At least one diffgram element is required after the schema section, which
                // matches how a DataTable serializes its rows with change state.
                global::System.Xml.Schema.XmlSchemaAny any2 = new global::System.Xml.Schema.XmlSchemaAny();
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1";
                any2.MinOccurs = new decimal(1);
                any2.ProcessContents = global::System.Xml.Schema.XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any2);
                // The fixed namespace and tableTypeName attributes let the deserializer find the
                // dataset schema and the table class that the XML belongs to.
                global::System.Xml.Schema.XmlSchemaAttribute attribute1 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute1.Name = "namespace";
                attribute1.FixedValue = ds.Namespace;
                type.Attributes.Add(attribute1);
                global::System.Xml.Schema.XmlSchemaAttribute attribute2 = new global::System.Xml.Schema.XmlSchemaAttribute();
                attribute2.Name = "tableTypeName";
                // This string must match the class name PAYMENTDataTable, or the fixed attribute
                // will point at a type that does not exist.
                attribute2.FixedValue = "PAYMENTDataTable";
                type.Attributes.Add(attribute2);
                type.Particle = sequence;
                global::System.Xml.Schema.XmlSchema dsSchema = ds.GetSchemaSerializable();
                // If no schema with this target namespace is present yet, the comparison is
                // skipped and the dataset schema is added directly.
                if (xs.Contains(dsSchema.TargetNamespace)) {
                    global::System.IO.MemoryStream s1 = new global::System.IO.MemoryStream();
                    global::System.IO.MemoryStream s2 = new global::System.IO.MemoryStream();
                    try {
                        global::System.Xml.Schema.XmlSchema schema = null;
                        // The dataset schema is written once to s1 and kept as the reference that
                        // every existing schema in the set is compared against.
                        dsSchema.Write(s1);
                        for (global::System.Collections.IEnumerator schemas = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator(); schemas.MoveNext(); ) {
                            schema = ((global::System.Xml.Schema.XmlSchema)(schemas.Current));
                            // s2 is reused for each candidate schema in the namespace, so it is
                            // cleared before each write; otherwise bytes from the previous
                            // candidate would remain and the comparison would fail.
                            s2.SetLength(0);
                            schema.Write(s2);
                            // Only schemas of the same serialized length go on to the byte-by-byte
                            // comparison; a length mismatch rules a candidate out without reading
                            // either stream.
                            if ((s1.Length == s2.Length)) {
                                s1.Position = 0;
                                s2.Position = 0;
                                // Both streams advance one byte per pass and the loop stops when
                                // s1 is exhausted or a pair of bytes differs; the empty body is
                                // intended, since all the work is in the condition.
                                for (; ((s1.Position != s1.Length) 
                                            && (s1.ReadByte() == s2.ReadByte())); ) {
                                    ;
                                }
                                // Reaching the end of s1 counts as a match, so the set already
                                // holds this schema and the method returns without adding it
                                // again.
                                if ((s1.Position == s1.Length)) {
                                    return type;
                                }
                            }
                        }
                    }
                    finally {
                        if ((s1 != null)) {
                            s1.Close();
                        }
                        if ((s2 != null)) {
                            s2.Close();
                        }
                    }
                }
                // Reached when the namespace is absent or no existing schema matches byte for
                // byte, so each distinct schema is added to the set only once.
                xs.Add(dsSchema);
                return type;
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
        }
        
        private PAYMENTDataTable tablePAYMENT;
        
        private COMMERC_TRANSFERDataTable tableCOMMERC_TRANSFER;
        
        private PAYMENT_SEALINGDataTable tablePAYMENT_SEALING;
        
        private global::System.Data.DataRelation relationPAYMENT_COMMERC_TRANSFER;
        
        private global::System.Data.DataRelation relationPAYMENT_PAYMENT_SEALING;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsCommercialTransfers() {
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
        public COMMERC_TRANSFERDataTable COMMERC_TRANSFER {
            get {
                return this.tableCOMMERC_TRANSFER;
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
            dsCommercialTransfers cln = ((dsCommercialTransfers)(base.Clone()));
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
            this.tableCOMMERC_TRANSFER = ((COMMERC_TRANSFERDataTable)(base.Tables["COMMERC_TRANSFER"]));
            if ((initTable == true)) {
                if ((this.tableCOMMERC_TRANSFER != null)) {
                    this.tableCOMMERC_TRANSFER.InitVars();
                }
            }
            this.tablePAYMENT_SEALING = ((PAYMENT_SEALINGDataTable)(base.Tables["PAYMENT_SEALING"]));
            if ((initTable == true)) {
                if ((this.tablePAYMENT_SEALING != null)) {
                    this.tablePAYMENT_SEALING.InitVars();
                }
            }
            this.relationPAYMENT_COMMERC_TRANSFER = this.Relations["PAYMENT_COMMERC_TRANSFER"];
            this.relationPAYMENT_PAYMENT_SEALING = this.Relations["PAYMENT_PAYMENT_SEALING"];
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsCommercialTransfers";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsCommercialTransfers.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tablePAYMENT = new PAYMENTDataTable();
            base.Tables.Add(this.tablePAYMENT);
            this.tableCOMMERC_TRANSFER = new COMMERC_TRANSFERDataTable();
            base.Tables.Add(this.tableCOMMERC_TRANSFER);
            this.tablePAYMENT_SEALING = new PAYMENT_SEALINGDataTable();
            base.Tables.Add(this.tablePAYMENT_SEALING);
            this.relationPAYMENT_COMMERC_TRANSFER = new global::System.Data.DataRelation("PAYMENT_COMMERC_TRANSFER", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tableCOMMERC_TRANSFER.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_COMMERC_TRANSFER);
            this.relationPAYMENT_PAYMENT_SEALING = new global::System.Data.DataRelation("PAYMENT_PAYMENT_SEALING", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tablePAYMENT_SEALING.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_PAYMENT_SEALING);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsCommercialTransfers ds = new dsCommercialTransfers();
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
        public delegate void COMMERC_TRANSFERRowChangeEventHandler(object sender, COMMERC_TRANSFERRowChangeEvent e);

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void PAYMENT_SEALINGRowChangeEventHandler(object sender, PAYMENT_SEALINGRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class COMMERC_TRANSFERDataTable : global::System.Data.TypedTableBase<COMMERC_TRANSFERRow> {

            
            private global::System.Data.DataColumn columnCOMMERC_TRANSFER_ID;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CLIENT;
            
            private global::System.Data.DataColumn columnCLIENT_CODE;
            
            private global::System.Data.DataColumn columnRATE;
            
            private global::System.Data.DataColumn columnSELL_BY_DATE;
            
            private global::System.Data.DataColumn columnCHARGE_FLAG;
            
            private global::System.Data.DataColumn columnCHARGE_ACC;
            
            private global::System.Data.DataColumn columnR_CHARGE_ACC_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_MODE;
            
            private global::System.Data.DataColumn columnPAYMENT_MODE_BEN;
            
            private global::System.Data.DataColumn columnTRADING_CODE;
            
            private global::System.Data.DataColumn columnFIN_TRANSFER_FLAG;
            
            private global::System.Data.DataColumn columnRATE_CODE;
            
            private global::System.Data.DataColumn columnMARGIN;
            
            private global::System.Data.DataColumn columnTICKET_FLAG;
            
            private global::System.Data.DataColumn columnCONFIRM_FLAG;
            
            private global::System.Data.DataColumn columnDEPOSIT_FLAG;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnBEN_THP_EXTRA_FLAG;
            
            private global::System.Data.DataColumn columnZU_01;
            
            private global::System.Data.DataColumn columnZU_02;
            
            private global::System.Data.DataColumn columnZU_03;
            
            private global::System.Data.DataColumn columnZU_04;
            
            private global::System.Data.DataColumn columnZU_05;
            
            private global::System.Data.DataColumn columnZU_06;
            
            private global::System.Data.DataColumn columnZU_07;
            
            private global::System.Data.DataColumn columnZU_08;
            
            private global::System.Data.DataColumn columnZU_09;
            
            private global::System.Data.DataColumn columnZU_10;
            
            private global::System.Data.DataColumn columnCUR_PURCHASE_REF;
            
            private global::System.Data.DataColumn columnCUR_PURCHASE_DATE;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_TRANSFERRowChangeEventHandler COMMERC_TRANSFERRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_TRANSFERRowChangeEventHandler COMMERC_TRANSFERRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_TRANSFERRowChangeEventHandler COMMERC_TRANSFERRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_TRANSFERRowChangeEventHandler COMMERC_TRANSFERRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_TRANSFERDataTable() {
                this.TableName = "COMMERC_TRANSFER";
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
                COMMERC_TRANSFERDataTable cln = ((COMMERC_TRANSFERDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new COMMERC_TRANSFERDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnCOMMERC_TRANSFER_ID = base.Columns["COMMERC_TRANSFER_ID"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnBENEFICIARY_CLIENT = base.Columns["BENEFICIARY_CLIENT"];
                this.columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
                this.columnRATE = base.Columns["RATE"];
                this.columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                this.columnCHARGE_FLAG = base.Columns["CHARGE_FLAG"];
                this.columnCHARGE_ACC = base.Columns["CHARGE_ACC"];
                this.columnR_CHARGE_ACC_ID = base.Columns["R_CHARGE_ACC_ID"];
                this.columnPAYMENT_MODE = base.Columns["PAYMENT_MODE"];
                this.columnPAYMENT_MODE_BEN = base.Columns["PAYMENT_MODE_BEN"];
                this.columnTRADING_CODE = base.Columns["TRADING_CODE"];
                this.columnFIN_TRANSFER_FLAG = base.Columns["FIN_TRANSFER_FLAG"];
                this.columnRATE_CODE = base.Columns["RATE_CODE"];
                this.columnMARGIN = base.Columns["MARGIN"];
                this.columnTICKET_FLAG = base.Columns["TICKET_FLAG"];
                this.columnCONFIRM_FLAG = base.Columns["CONFIRM_FLAG"];
                this.columnDEPOSIT_FLAG = base.Columns["DEPOSIT_FLAG"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnBEN_THP_EXTRA_FLAG = base.Columns["BEN_THP_EXTRA_FLAG"];
                this.columnZU_01 = base.Columns["ZU_01"];
                this.columnZU_02 = base.Columns["ZU_02"];
                this.columnZU_03 = base.Columns["ZU_03"];
                this.columnZU_04 = base.Columns["ZU_04"];
                this.columnZU_05 = base.Columns["ZU_05"];
                this.columnZU_06 = base.Columns["ZU_06"];
                this.columnZU_07 = base.Columns["ZU_07"];
                this.columnZU_08 = base.Columns["ZU_08"];
                this.columnZU_09 = base.Columns["ZU_09"];
                this.columnZU_10 = base.Columns["ZU_10"];
                this.columnCUR_PURCHASE_REF = base.Columns["CUR_PURCHASE_REF"];
                this.columnCUR_PURCHASE_DATE = base.Columns["CUR_PURCHASE_DATE"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnCOMMERC_TRANSFER_ID = new global::System.Data.DataColumn("COMMERC_TRANSFER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOMMERC_TRANSFER_ID);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnBENEFICIARY_CLIENT = new global::System.Data.DataColumn("BENEFICIARY_CLIENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CLIENT);
                this.columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_CODE);
                this.columnRATE = new global::System.Data.DataColumn("RATE", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE);
                this.columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSELL_BY_DATE);
                this.columnCHARGE_FLAG = new global::System.Data.DataColumn("CHARGE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_FLAG);
                this.columnCHARGE_ACC = new global::System.Data.DataColumn("CHARGE_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_ACC);
                this.columnR_CHARGE_ACC_ID = new global::System.Data.DataColumn("R_CHARGE_ACC_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CHARGE_ACC_ID);
                this.columnPAYMENT_MODE = new global::System.Data.DataColumn("PAYMENT_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_MODE);
                this.columnPAYMENT_MODE_BEN = new global::System.Data.DataColumn("PAYMENT_MODE_BEN", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_MODE_BEN);
                this.columnTRADING_CODE = new global::System.Data.DataColumn("TRADING_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRADING_CODE);
                this.columnFIN_TRANSFER_FLAG = new global::System.Data.DataColumn("FIN_TRANSFER_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFIN_TRANSFER_FLAG);
                this.columnRATE_CODE = new global::System.Data.DataColumn("RATE_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE_CODE);
                this.columnMARGIN = new global::System.Data.DataColumn("MARGIN", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMARGIN);
                this.columnTICKET_FLAG = new global::System.Data.DataColumn("TICKET_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTICKET_FLAG);
                this.columnCONFIRM_FLAG = new global::System.Data.DataColumn("CONFIRM_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCONFIRM_FLAG);
                this.columnDEPOSIT_FLAG = new global::System.Data.DataColumn("DEPOSIT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEPOSIT_FLAG);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnBEN_THP_EXTRA_FLAG = new global::System.Data.DataColumn("BEN_THP_EXTRA_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_THP_EXTRA_FLAG);
                this.columnZU_01 = new global::System.Data.DataColumn("ZU_01", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_01);
                this.columnZU_02 = new global::System.Data.DataColumn("ZU_02", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_02);
                this.columnZU_03 = new global::System.Data.DataColumn("ZU_03", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_03);
                this.columnZU_04 = new global::System.Data.DataColumn("ZU_04", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_04);
                this.columnZU_05 = new global::System.Data.DataColumn("ZU_05", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_05);
                this.columnZU_06 = new global::System.Data.DataColumn("ZU_06", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_06);
                this.columnZU_07 = new global::System.Data.DataColumn("ZU_07", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_07);
                this.columnZU_08 = new global::System.Data.DataColumn("ZU_08", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_08);
                this.columnZU_09 = new global::System.Data.DataColumn("ZU_09", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_09);
                this.columnZU_10 = new global::System.Data.DataColumn("ZU_10", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnZU_10);
                this.columnCUR_PURCHASE_REF = new global::System.Data.DataColumn("CUR_PURCHASE_REF", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_PURCHASE_REF);
                this.columnCUR_PURCHASE_DATE = new global::System.Data.DataColumn("CUR_PURCHASE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_PURCHASE_DATE);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnCOMMERC_TRANSFER_ID}, true));
                this.columnCOMMERC_TRANSFER_ID.AutoIncrement = true;
                this.columnCOMMERC_TRANSFER_ID.AutoIncrementSeed = -1;
                this.columnCOMMERC_TRANSFER_ID.AutoIncrementStep = -1;
                this.columnCOMMERC_TRANSFER_ID.AllowDBNull = false;
                this.columnCOMMERC_TRANSFER_ID.Unique = true;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnBENEFICIARY_CLIENT.MaxLength = 10;
                this.columnCLIENT_CODE.MaxLength = 10;
                this.columnCHARGE_ACC.MaxLength = 10;
                this.columnSITE_NUMBER.AllowDBNull = false;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnZU_01.MaxLength = 50;
                this.columnZU_02.MaxLength = 50;
                this.columnZU_03.MaxLength = 50;
                this.columnZU_04.MaxLength = 50;
                this.columnZU_05.MaxLength = 50;
                this.columnZU_06.MaxLength = 50;
                this.columnZU_07.MaxLength = 50;
                this.columnZU_08.MaxLength = 50;
                this.columnZU_09.MaxLength = 50;
                this.columnZU_10.MaxLength = 50;
                this.columnCUR_PURCHASE_REF.MaxLength = 16;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_TRANSFERRow NewCOMMERC_TRANSFERRow() {
                return ((COMMERC_TRANSFERRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new COMMERC_TRANSFERRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(COMMERC_TRANSFERRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.COMMERC_TRANSFERRowChanged != null)) {
                    this.COMMERC_TRANSFERRowChanged(this, new COMMERC_TRANSFERRowChangeEvent(((COMMERC_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.COMMERC_TRANSFERRowChanging != null)) {
                    this.COMMERC_TRANSFERRowChanging(this, new COMMERC_TRANSFERRowChangeEvent(((COMMERC_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.COMMERC_TRANSFERRowDeleted != null)) {
                    this.COMMERC_TRANSFERRowDeleted(this, new COMMERC_TRANSFERRowChangeEvent(((COMMERC_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.COMMERC_TRANSFERRowDeleting != null)) {
                    this.COMMERC_TRANSFERRowDeleting(this, new COMMERC_TRANSFERRowChangeEvent(((COMMERC_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveCOMMERC_TRANSFERRow(COMMERC_TRANSFERRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsCommercialTransfers ds = new dsCommercialTransfers();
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
                attribute2.FixedValue = "COMMERC_TRANSFERDataTable";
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
                dsCommercialTransfers ds = new dsCommercialTransfers();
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
        public partial class COMMERC_TRANSFERRow : global::System.Data.DataRow {
            
            private COMMERC_TRANSFERDataTable tableCOMMERC_TRANSFER;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal COMMERC_TRANSFERRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableCOMMERC_TRANSFER = ((COMMERC_TRANSFERDataTable)(this.Table));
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
        public class COMMERC_TRANSFERRowChangeEvent : global::System.EventArgs {
            
            private COMMERC_TRANSFERRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_TRANSFERRowChangeEvent(COMMERC_TRANSFERRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_TRANSFERRow Row {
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
