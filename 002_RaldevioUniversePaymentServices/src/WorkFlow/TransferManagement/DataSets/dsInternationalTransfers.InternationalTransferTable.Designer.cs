#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsInternationalTransfers : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class INTERNAT_TRANSFERDataTable : global::System.Data.TypedTableBase<INTERNAT_TRANSFERRow> {
            
            private global::System.Data.DataColumn columnINTERNAT_TRANSFER_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnOCC_BRANCH;
            
            private global::System.Data.DataColumn columnCORRESPONDENT;
            
            private global::System.Data.DataColumn columnRATE;
            
            private global::System.Data.DataColumn columnSELL_BY_DATE;
            
            private global::System.Data.DataColumn columnCHARGE_FLAG;
            
            private global::System.Data.DataColumn columnPAYMENT_MODE;
            
            private global::System.Data.DataColumn columnCUR_PURCHASE_FLAG;
            
            private global::System.Data.DataColumn columnCUR_PURCHASE_REF;
            
            private global::System.Data.DataColumn columnCUR_PURCHASE_DATE;
            
            private global::System.Data.DataColumn columnPAID_WARN;
            
            private global::System.Data.DataColumn columnPAID_WARN_MODE;
            
            private global::System.Data.DataColumn columnPAID_WARN_CODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_FLAG;
            
            private global::System.Data.DataColumn columnWARN_BANK_MODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_CODE;
            
            private global::System.Data.DataColumn columnCONTRACT_PAY;
            
            private global::System.Data.DataColumn columnINTRA_GROUP_PAY;
            
            private global::System.Data.DataColumn columnSET_OFF_FLAG;
            
            private global::System.Data.DataColumn columnPRIORITY;
            
            private global::System.Data.DataColumn columnRTGS_FLAG;
            
            private global::System.Data.DataColumn columnINSTRUCTION_FLAG;
            
            private global::System.Data.DataColumn columnINSTRUCTION_TEXT;
            
            private global::System.Data.DataColumn columnIDENT_FLAG;
            
            private global::System.Data.DataColumn columnPAYM_EXC_FLAG;
            
            private global::System.Data.DataColumn columnTICKET_FLAG;
            
            private global::System.Data.DataColumn columnCONFIRM_FLAG;
            
            private global::System.Data.DataColumn columnDEPOSIT_FLAG;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CLIENT;
            
            private global::System.Data.DataColumn columnCHARGE_ACC;
            
            private global::System.Data.DataColumn columnOCC_FLAG;
            
            private global::System.Data.DataColumn columnAMOUNT_FLAG;
            
            private global::System.Data.DataColumn columnBEN_THP_EXTRA_FLAG;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnCLIENT_CODE;
            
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
            
            private global::System.Data.DataColumn columnR_CHARGE_ACC_ID;
            
            private global::System.Data.DataColumn columnROWVERSION;
            
            private global::System.Data.DataColumn columnAIM;
            
            private global::System.Data.DataColumn columnDIRECT_FLAG;
            
            private global::System.Data.DataColumn columnBENEF_REFER;
            
            private global::System.Data.DataColumn columnFINOPER_FLAG;
            
            private global::System.Data.DataColumn columnNIF;
            
            private global::System.Data.DataColumn columnNOF;
            
            private global::System.Data.DataColumn columnISIN_CODE;
            
            private global::System.Data.DataColumn columnINVOICE1;
            
            private global::System.Data.DataColumn columnINVOICE2;
            
            private global::System.Data.DataColumn columnINVOICE3;
            
            private global::System.Data.DataColumn columnINVOICE4;
            
            private global::System.Data.DataColumn columnINVOICE5;
            
            private global::System.Data.DataColumn columnBENEFICIARY_SUFF;
            
            private global::System.Data.DataColumn columnCMP_SUFF;
            
            private global::System.Data.DataColumn columnINVOICE6;
            
            private global::System.Data.DataColumn columnPURPOSE2;
            
            private INTERNAT_TRANSFERRowChangeEventHandler rowChangingHandler;
            
            private INTERNAT_TRANSFERRowChangeEventHandler rowChangedHandler;
            
            private INTERNAT_TRANSFERRowChangeEventHandler rowDeletingHandler;
            
            private INTERNAT_TRANSFERRowChangeEventHandler rowDeletedHandler;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn BENEFICIARY_SUFFColumn {
                get {
                    return this.columnBENEFICIARY_SUFF;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn CMP_SUFFColumn {
                get {
                    return this.columnCMP_SUFF;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn INVOICE6Column {
                get {
                    return this.columnINVOICE6;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn PURPOSE2Column {
                get {
                    return this.columnPURPOSE2;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRow this[int index] {
                get {
                    return ((INTERNAT_TRANSFERRow)(this.Rows[index]));
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTERNAT_TRANSFERRowChangeEventHandler INTERNAT_TRANSFERRowChanging {
                add {
                    rowChangingHandler += value;
                }
                remove {
                    rowChangingHandler -= value;
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTERNAT_TRANSFERRowChangeEventHandler INTERNAT_TRANSFERRowChanged {
                add {
                    rowChangedHandler += value;
                }
                remove {
                    rowChangedHandler -= value;
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTERNAT_TRANSFERRowChangeEventHandler INTERNAT_TRANSFERRowDeleting {
                add {
                    rowDeletingHandler += value;
                }
                remove {
                    rowDeletingHandler -= value;
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTERNAT_TRANSFERRowChangeEventHandler INTERNAT_TRANSFERRowDeleted {
                add {
                    rowDeletedHandler += value;
                }
                remove {
                    rowDeletedHandler -= value;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void AddINTERNAT_TRANSFERRow(INTERNAT_TRANSFERRow row) {
                this.Rows.Add(row);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRow AddINTERNAT_TRANSFERRow(PAYMENTRow parentPAYMENTRowByPAYMENT_INTERNAT_TRANSFER, short SITE_NUMBER, string OCC_BRANCH, string CORRESPONDENT, decimal RATE, System.DateTime SELL_BY_DATE, short CHARGE_FLAG, short PAYMENT_MODE, short CUR_PURCHASE_FLAG, string CUR_PURCHASE_REF, System.DateTime CUR_PURCHASE_DATE, short PAID_WARN, short PAID_WARN_MODE, string PAID_WARN_CODE, short WARN_BANK_FLAG, short WARN_BANK_MODE, string WARN_BANK_CODE, short CONTRACT_PAY, short INTRA_GROUP_PAY, short SET_OFF_FLAG, short PRIORITY, short RTGS_FLAG, short INSTRUCTION_FLAG, string INSTRUCTION_TEXT, short IDENT_FLAG, short PAYM_EXC_FLAG, short TICKET_FLAG, short CONFIRM_FLAG, short DEPOSIT_FLAG, string BENEFICIARY_CMP, string BENEFICIARY_CLIENT, string CHARGE_ACC, short OCC_FLAG, short AMOUNT_FLAG, short BEN_THP_EXTRA_FLAG, string BRANCH_CODE, string CLIENT_CODE, string ZU_01, string ZU_02, string ZU_03, string ZU_04, string ZU_05, string ZU_06, string ZU_07, string ZU_08, string ZU_09, string ZU_10, int R_CHARGE_ACC_ID, byte[] ROWVERSION, short AIM, bool DIRECT_FLAG, string BENEF_REFER, bool FINOPER_FLAG, string NIF, string NOF, string ISIN_CODE, string INVOICE1, string INVOICE2, string INVOICE3, string INVOICE4, string INVOICE5, int BENEFICIARY_SUFF, int CMP_SUFF, string INVOICE6, string PURPOSE2) {
                INTERNAT_TRANSFERRow rowINTERNAT_TRANSFERRow = ((INTERNAT_TRANSFERRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        null,
                        null,
                        SITE_NUMBER,
                        OCC_BRANCH,
                        CORRESPONDENT,
                        RATE,
                        SELL_BY_DATE,
                        CHARGE_FLAG,
                        PAYMENT_MODE,
                        CUR_PURCHASE_FLAG,
                        CUR_PURCHASE_REF,
                        CUR_PURCHASE_DATE,
                        PAID_WARN,
                        PAID_WARN_MODE,
                        PAID_WARN_CODE,
                        WARN_BANK_FLAG,
                        WARN_BANK_MODE,
                        WARN_BANK_CODE,
                        CONTRACT_PAY,
                        INTRA_GROUP_PAY,
                        SET_OFF_FLAG,
                        PRIORITY,
                        RTGS_FLAG,
                        INSTRUCTION_FLAG,
                        INSTRUCTION_TEXT,
                        IDENT_FLAG,
                        PAYM_EXC_FLAG,
                        TICKET_FLAG,
                        CONFIRM_FLAG,
                        DEPOSIT_FLAG,
                        BENEFICIARY_CMP,
                        BENEFICIARY_CLIENT,
                        CHARGE_ACC,
                        OCC_FLAG,
                        AMOUNT_FLAG,
                        BEN_THP_EXTRA_FLAG,
                        BRANCH_CODE,
                        CLIENT_CODE,
                        ZU_01,
                        ZU_02,
                        ZU_03,
                        ZU_04,
                        ZU_05,
                        ZU_06,
                        ZU_07,
                        ZU_08,
                        ZU_09,
                        ZU_10,
                        R_CHARGE_ACC_ID,
                        ROWVERSION,
                        AIM,
                        DIRECT_FLAG,
                        BENEF_REFER,
                        FINOPER_FLAG,
                        NIF,
                        NOF,
                        ISIN_CODE,
                        INVOICE1,
                        INVOICE2,
                        INVOICE3,
                        INVOICE4,
                        INVOICE5,
                        BENEFICIARY_SUFF,
                        CMP_SUFF,
                        INVOICE6,
                        PURPOSE2};
                if ((parentPAYMENTRowByPAYMENT_INTERNAT_TRANSFER != null)) {
                    columnValuesArray[1] = parentPAYMENTRowByPAYMENT_INTERNAT_TRANSFER[1];
                }
                rowINTERNAT_TRANSFERRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowINTERNAT_TRANSFERRow);
                return rowINTERNAT_TRANSFERRow;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRow FindByINTERNAT_TRANSFER_ID(int INTERNAT_TRANSFER_ID) {
                return ((INTERNAT_TRANSFERRow)(this.Rows.Find(new object[] {
                            INTERNAT_TRANSFER_ID})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                INTERNAT_TRANSFERDataTable cln = ((INTERNAT_TRANSFERDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new INTERNAT_TRANSFERDataTable();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnINTERNAT_TRANSFER_ID = base.Columns["INTERNAT_TRANSFER_ID"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnOCC_BRANCH = base.Columns["OCC_BRANCH"];
                this.columnCORRESPONDENT = base.Columns["CORRESPONDENT"];
                this.columnRATE = base.Columns["RATE"];
                this.columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                this.columnCHARGE_FLAG = base.Columns["CHARGE_FLAG"];
                this.columnPAYMENT_MODE = base.Columns["PAYMENT_MODE"];
                this.columnCUR_PURCHASE_FLAG = base.Columns["CUR_PURCHASE_FLAG"];
                this.columnCUR_PURCHASE_REF = base.Columns["CUR_PURCHASE_REF"];
                this.columnCUR_PURCHASE_DATE = base.Columns["CUR_PURCHASE_DATE"];
                this.columnPAID_WARN = base.Columns["PAID_WARN"];
                this.columnPAID_WARN_MODE = base.Columns["PAID_WARN_MODE"];
                this.columnPAID_WARN_CODE = base.Columns["PAID_WARN_CODE"];
                this.columnWARN_BANK_FLAG = base.Columns["WARN_BANK_FLAG"];
                this.columnWARN_BANK_MODE = base.Columns["WARN_BANK_MODE"];
                this.columnWARN_BANK_CODE = base.Columns["WARN_BANK_CODE"];
                this.columnCONTRACT_PAY = base.Columns["CONTRACT_PAY"];
                this.columnINTRA_GROUP_PAY = base.Columns["INTRA_GROUP_PAY"];
                this.columnSET_OFF_FLAG = base.Columns["SET_OFF_FLAG"];
                this.columnPRIORITY = base.Columns["PRIORITY"];
                this.columnRTGS_FLAG = base.Columns["RTGS_FLAG"];
                this.columnINSTRUCTION_FLAG = base.Columns["INSTRUCTION_FLAG"];
                this.columnINSTRUCTION_TEXT = base.Columns["INSTRUCTION_TEXT"];
                this.columnIDENT_FLAG = base.Columns["IDENT_FLAG"];
                this.columnPAYM_EXC_FLAG = base.Columns["PAYM_EXC_FLAG"];
                this.columnTICKET_FLAG = base.Columns["TICKET_FLAG"];
                this.columnCONFIRM_FLAG = base.Columns["CONFIRM_FLAG"];
                this.columnDEPOSIT_FLAG = base.Columns["DEPOSIT_FLAG"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                this.columnBENEFICIARY_CLIENT = base.Columns["BENEFICIARY_CLIENT"];
                this.columnCHARGE_ACC = base.Columns["CHARGE_ACC"];
                this.columnOCC_FLAG = base.Columns["OCC_FLAG"];
                this.columnAMOUNT_FLAG = base.Columns["AMOUNT_FLAG"];
                this.columnBEN_THP_EXTRA_FLAG = base.Columns["BEN_THP_EXTRA_FLAG"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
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
                this.columnR_CHARGE_ACC_ID = base.Columns["R_CHARGE_ACC_ID"];
                this.columnROWVERSION = base.Columns["ROWVERSION"];
                this.columnAIM = base.Columns["AIM"];
                this.columnDIRECT_FLAG = base.Columns["DIRECT_FLAG"];
                this.columnBENEF_REFER = base.Columns["BENEF_REFER"];
                this.columnFINOPER_FLAG = base.Columns["FINOPER_FLAG"];
                this.columnNIF = base.Columns["NIF"];
                this.columnNOF = base.Columns["NOF"];
                this.columnISIN_CODE = base.Columns["ISIN_CODE"];
                this.columnINVOICE1 = base.Columns["INVOICE1"];
                this.columnINVOICE2 = base.Columns["INVOICE2"];
                this.columnINVOICE3 = base.Columns["INVOICE3"];
                this.columnINVOICE4 = base.Columns["INVOICE4"];
                this.columnINVOICE5 = base.Columns["INVOICE5"];
                this.columnBENEFICIARY_SUFF = base.Columns["BENEFICIARY_SUFF"];
                this.columnCMP_SUFF = base.Columns["CMP_SUFF"];
                this.columnINVOICE6 = base.Columns["INVOICE6"];
                this.columnPURPOSE2 = base.Columns["PURPOSE2"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERDataTable() {
                this.TableName = "INTERNAT_TRANSFER";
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
            private void InitClass() {
                this.columnINTERNAT_TRANSFER_ID = new global::System.Data.DataColumn("INTERNAT_TRANSFER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINTERNAT_TRANSFER_ID);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnOCC_BRANCH = new global::System.Data.DataColumn("OCC_BRANCH", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOCC_BRANCH);
                this.columnCORRESPONDENT = new global::System.Data.DataColumn("CORRESPONDENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCORRESPONDENT);
                this.columnRATE = new global::System.Data.DataColumn("RATE", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE);
                this.columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSELL_BY_DATE);
                this.columnCHARGE_FLAG = new global::System.Data.DataColumn("CHARGE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_FLAG);
                this.columnPAYMENT_MODE = new global::System.Data.DataColumn("PAYMENT_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_MODE);
                this.columnCUR_PURCHASE_FLAG = new global::System.Data.DataColumn("CUR_PURCHASE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_PURCHASE_FLAG);
                this.columnCUR_PURCHASE_REF = new global::System.Data.DataColumn("CUR_PURCHASE_REF", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_PURCHASE_REF);
                this.columnCUR_PURCHASE_DATE = new global::System.Data.DataColumn("CUR_PURCHASE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_PURCHASE_DATE);
                this.columnPAID_WARN = new global::System.Data.DataColumn("PAID_WARN", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAID_WARN);
                this.columnPAID_WARN_MODE = new global::System.Data.DataColumn("PAID_WARN_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAID_WARN_MODE);
                this.columnPAID_WARN_CODE = new global::System.Data.DataColumn("PAID_WARN_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAID_WARN_CODE);
                this.columnWARN_BANK_FLAG = new global::System.Data.DataColumn("WARN_BANK_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnWARN_BANK_FLAG);
                this.columnWARN_BANK_MODE = new global::System.Data.DataColumn("WARN_BANK_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnWARN_BANK_MODE);
                this.columnWARN_BANK_CODE = new global::System.Data.DataColumn("WARN_BANK_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnWARN_BANK_CODE);
                this.columnCONTRACT_PAY = new global::System.Data.DataColumn("CONTRACT_PAY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCONTRACT_PAY);
                this.columnINTRA_GROUP_PAY = new global::System.Data.DataColumn("INTRA_GROUP_PAY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINTRA_GROUP_PAY);
                this.columnSET_OFF_FLAG = new global::System.Data.DataColumn("SET_OFF_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSET_OFF_FLAG);
                this.columnPRIORITY = new global::System.Data.DataColumn("PRIORITY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPRIORITY);
                this.columnRTGS_FLAG = new global::System.Data.DataColumn("RTGS_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRTGS_FLAG);
                this.columnINSTRUCTION_FLAG = new global::System.Data.DataColumn("INSTRUCTION_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINSTRUCTION_FLAG);
                this.columnINSTRUCTION_TEXT = new global::System.Data.DataColumn("INSTRUCTION_TEXT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINSTRUCTION_TEXT);
                this.columnIDENT_FLAG = new global::System.Data.DataColumn("IDENT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIDENT_FLAG);
                this.columnPAYM_EXC_FLAG = new global::System.Data.DataColumn("PAYM_EXC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYM_EXC_FLAG);
                this.columnTICKET_FLAG = new global::System.Data.DataColumn("TICKET_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTICKET_FLAG);
                this.columnCONFIRM_FLAG = new global::System.Data.DataColumn("CONFIRM_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCONFIRM_FLAG);
                this.columnDEPOSIT_FLAG = new global::System.Data.DataColumn("DEPOSIT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEPOSIT_FLAG);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
                this.columnBENEFICIARY_CLIENT = new global::System.Data.DataColumn("BENEFICIARY_CLIENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CLIENT);
                this.columnCHARGE_ACC = new global::System.Data.DataColumn("CHARGE_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_ACC);
                this.columnOCC_FLAG = new global::System.Data.DataColumn("OCC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOCC_FLAG);
                this.columnAMOUNT_FLAG = new global::System.Data.DataColumn("AMOUNT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAMOUNT_FLAG);
                this.columnBEN_THP_EXTRA_FLAG = new global::System.Data.DataColumn("BEN_THP_EXTRA_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_THP_EXTRA_FLAG);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_CODE);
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
                this.columnR_CHARGE_ACC_ID = new global::System.Data.DataColumn("R_CHARGE_ACC_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CHARGE_ACC_ID);
                this.columnROWVERSION = new global::System.Data.DataColumn("ROWVERSION", typeof(byte[]), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnROWVERSION);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.columnDIRECT_FLAG = new global::System.Data.DataColumn("DIRECT_FLAG", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDIRECT_FLAG);
                this.columnBENEF_REFER = new global::System.Data.DataColumn("BENEF_REFER", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEF_REFER);
                this.columnFINOPER_FLAG = new global::System.Data.DataColumn("FINOPER_FLAG", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFINOPER_FLAG);
                this.columnNIF = new global::System.Data.DataColumn("NIF", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNIF);
                this.columnNOF = new global::System.Data.DataColumn("NOF", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNOF);
                this.columnISIN_CODE = new global::System.Data.DataColumn("ISIN_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnISIN_CODE);
                this.columnINVOICE1 = new global::System.Data.DataColumn("INVOICE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE1);
                this.columnINVOICE2 = new global::System.Data.DataColumn("INVOICE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE2);
                this.columnINVOICE3 = new global::System.Data.DataColumn("INVOICE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE3);
                this.columnINVOICE4 = new global::System.Data.DataColumn("INVOICE4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE4);
                this.columnINVOICE5 = new global::System.Data.DataColumn("INVOICE5", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE5);
                this.columnBENEFICIARY_SUFF = new global::System.Data.DataColumn("BENEFICIARY_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_SUFF);
                this.columnCMP_SUFF = new global::System.Data.DataColumn("CMP_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_SUFF);
                this.columnINVOICE6 = new global::System.Data.DataColumn("INVOICE6", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE6);
                this.columnPURPOSE2 = new global::System.Data.DataColumn("PURPOSE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE2);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnINTERNAT_TRANSFER_ID}, true));
                this.columnINTERNAT_TRANSFER_ID.AutoIncrement = true;
                this.columnINTERNAT_TRANSFER_ID.AutoIncrementSeed = -1;
                this.columnINTERNAT_TRANSFER_ID.AutoIncrementStep = -1;
                this.columnINTERNAT_TRANSFER_ID.AllowDBNull = false;
                this.columnINTERNAT_TRANSFER_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnSITE_NUMBER.AllowDBNull = false;
                this.columnOCC_BRANCH.MaxLength = 8;
                this.columnCORRESPONDENT.MaxLength = 11;
                this.columnCUR_PURCHASE_REF.MaxLength = 16;
                this.columnPAID_WARN_CODE.MaxLength = 35;
                this.columnWARN_BANK_CODE.MaxLength = 35;
                this.columnINSTRUCTION_TEXT.MaxLength = 35;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnBENEFICIARY_CLIENT.MaxLength = 10;
                this.columnCHARGE_ACC.MaxLength = 10;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnCLIENT_CODE.MaxLength = 10;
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
                this.columnROWVERSION.ReadOnly = true;
                this.columnINVOICE1.MaxLength = 27;
                this.columnINVOICE2.MaxLength = 27;
                this.columnINVOICE3.MaxLength = 27;
                this.columnINVOICE4.MaxLength = 27;
                this.columnINVOICE5.MaxLength = 27;
                this.columnINVOICE6.MaxLength = 27;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTERNAT_TRANSFERRow NewINTERNAT_TRANSFERRow() {
                return ((INTERNAT_TRANSFERRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new INTERNAT_TRANSFERRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(INTERNAT_TRANSFERRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.rowChangedHandler != null)) {
                    this.rowChangedHandler(this, new INTERNAT_TRANSFERRowChangeEvent(((INTERNAT_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.rowChangingHandler != null)) {
                    this.rowChangingHandler(this, new INTERNAT_TRANSFERRowChangeEvent(((INTERNAT_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.rowDeletedHandler != null)) {
                    this.rowDeletedHandler(this, new INTERNAT_TRANSFERRowChangeEvent(((INTERNAT_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.rowDeletingHandler != null)) {
                    this.rowDeletingHandler(this, new INTERNAT_TRANSFERRowChangeEvent(((INTERNAT_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveINTERNAT_TRANSFERRow(INTERNAT_TRANSFERRow row) {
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
                attribute2.FixedValue = "INTERNAT_TRANSFERDataTable";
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
