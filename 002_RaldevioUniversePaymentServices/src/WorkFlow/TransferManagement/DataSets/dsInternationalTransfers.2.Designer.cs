#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsInternationalTransfers")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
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
        }
    }
}

#pragma warning restore 1591
