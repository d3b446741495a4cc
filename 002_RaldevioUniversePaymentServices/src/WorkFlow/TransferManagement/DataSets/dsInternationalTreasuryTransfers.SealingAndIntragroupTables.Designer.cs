namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsInternationalTreasuryTransfers")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsInternationalTreasuryTransfers : global::System.Data.DataSet {

        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class PAYMENT_SEALINGDataTable : global::System.Data.TypedTableBase<PAYMENT_SEALINGRow> {

            private global::System.Data.DataColumn columnPAYMENT_SEALING_ID;

            private global::System.Data.DataColumn columnPAYMENT_CODE;

            private global::System.Data.DataColumn columnSITE_NUMBER;

            private global::System.Data.DataColumn columnSEALING_KEY;

            private global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.PAYMENT_SEALINGRowChangeEventHandler paymentSealingRowChanging;

            private global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.PAYMENT_SEALINGRowChangeEventHandler paymentSealingRowChanged;

            private global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.PAYMENT_SEALINGRowChangeEventHandler paymentSealingRowDeleting;

            private global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.PAYMENT_SEALINGRowChangeEventHandler paymentSealingRowDeleted;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
                if ((this.paymentSealingRowChanged != null)) {
                    this.paymentSealingRowChanged(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.paymentSealingRowChanging != null)) {
                    this.paymentSealingRowChanging(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.paymentSealingRowDeleted != null)) {
                    this.paymentSealingRowDeleted(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.paymentSealingRowDeleting != null)) {
                    this.paymentSealingRowDeleting(this, new PAYMENT_SEALINGRowChangeEvent(((PAYMENT_SEALINGRow)(e.Row)), e.Action));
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
                dsInternationalTreasuryTransfers ds = new dsInternationalTreasuryTransfers();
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

        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class INTRAGRP_TRANSFERDataTable : global::System.Data.TypedTableBase<INTRAGRP_TRANSFERRow> {
            
            private global::System.Data.DataColumn columnINTRAGRP_TRANSFER_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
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
            
            private global::System.Data.DataColumn columnCHARGE_ACC;
            
            private global::System.Data.DataColumn columnOCC_FLAG;
            
            private global::System.Data.DataColumn columnOCC_BRANCH;
            
            private global::System.Data.DataColumn columnAMOUNT_FLAG;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnBEN_CASH_CMP;
            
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
            
            private global::System.Data.DataColumn columnCMP_SUFF;
            
            private global::System.Data.DataColumn columnBENEFICIARY_SUFF;
            
            private global::System.Data.DataColumn columnAIM;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTRAGRP_TRANSFERRowChangeEventHandler INTRAGRP_TRANSFERRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTRAGRP_TRANSFERRowChangeEventHandler INTRAGRP_TRANSFERRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTRAGRP_TRANSFERRowChangeEventHandler INTRAGRP_TRANSFERRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event INTRAGRP_TRANSFERRowChangeEventHandler INTRAGRP_TRANSFERRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.INTRAGRP_TRANSFERRow AddINTRAGRP_TRANSFERRow(global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.PAYMENTRow parentPAYMENTRowByPAYMENT_INTRAGRP_TRANSFER, short SITE_NUMBER, string BENEFICIARY_CMP, string CORRESPONDENT, decimal RATE, System.DateTime SELL_BY_DATE, short CHARGE_FLAG, short PAYMENT_MODE, short CUR_PURCHASE_FLAG, string CUR_PURCHASE_REF, System.DateTime CUR_PURCHASE_DATE, short PAID_WARN, short PAID_WARN_MODE, string PAID_WARN_CODE, short WARN_BANK_FLAG, short WARN_BANK_MODE, string WARN_BANK_CODE, short CONTRACT_PAY, short INTRA_GROUP_PAY, short SET_OFF_FLAG, short PRIORITY, short RTGS_FLAG, short INSTRUCTION_FLAG, string INSTRUCTION_TEXT, short IDENT_FLAG, short PAYM_EXC_FLAG, short TICKET_FLAG, short CONFIRM_FLAG, short DEPOSIT_FLAG, string CHARGE_ACC, short OCC_FLAG, string OCC_BRANCH, short AMOUNT_FLAG, string BRANCH_CODE, string BEN_CASH_CMP, string ZU_01, string ZU_02, string ZU_03, string ZU_04, string ZU_05, string ZU_06, string ZU_07, string ZU_08, string ZU_09, string ZU_10, int R_CHARGE_ACC_ID, byte[] ROWVERSION, int CMP_SUFF, int BENEFICIARY_SUFF, short AIM) {
                Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.INTRAGRP_TRANSFERRow rowINTRAGRP_TRANSFERRow = ((Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.INTRAGRP_TRANSFERRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        null,
                        null,
                        SITE_NUMBER,
                        BENEFICIARY_CMP,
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
                        CHARGE_ACC,
                        OCC_FLAG,
                        OCC_BRANCH,
                        AMOUNT_FLAG,
                        BRANCH_CODE,
                        BEN_CASH_CMP,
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
                        CMP_SUFF,
                        BENEFICIARY_SUFF,
                        AIM};
                if ((parentPAYMENTRowByPAYMENT_INTRAGRP_TRANSFER != null)) {
                    columnValuesArray[1] = parentPAYMENTRowByPAYMENT_INTRAGRP_TRANSFER[1];
                }
                rowINTRAGRP_TRANSFERRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowINTRAGRP_TRANSFERRow);
                return rowINTRAGRP_TRANSFERRow;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTRAGRP_TRANSFERRow FindByINTRAGRP_TRANSFER_ID(int INTRAGRP_TRANSFER_ID) {
                return ((INTRAGRP_TRANSFERRow)(this.Rows.Find(new object[] {
                            INTRAGRP_TRANSFER_ID})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.INTRAGRP_TRANSFERDataTable cln = ((global::Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTreasuryTransfers.INTRAGRP_TRANSFERDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new INTRAGRP_TRANSFERDataTable();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnINTRAGRP_TRANSFER_ID = base.Columns["INTRAGRP_TRANSFER_ID"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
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
                this.columnCHARGE_ACC = base.Columns["CHARGE_ACC"];
                this.columnOCC_FLAG = base.Columns["OCC_FLAG"];
                this.columnOCC_BRANCH = base.Columns["OCC_BRANCH"];
                this.columnAMOUNT_FLAG = base.Columns["AMOUNT_FLAG"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnBEN_CASH_CMP = base.Columns["BEN_CASH_CMP"];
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
                this.columnCMP_SUFF = base.Columns["CMP_SUFF"];
                this.columnBENEFICIARY_SUFF = base.Columns["BENEFICIARY_SUFF"];
                this.columnAIM = base.Columns["AIM"];
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnINTRAGRP_TRANSFER_ID = new global::System.Data.DataColumn("INTRAGRP_TRANSFER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINTRAGRP_TRANSFER_ID);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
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
                this.columnCHARGE_ACC = new global::System.Data.DataColumn("CHARGE_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_ACC);
                this.columnOCC_FLAG = new global::System.Data.DataColumn("OCC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOCC_FLAG);
                this.columnOCC_BRANCH = new global::System.Data.DataColumn("OCC_BRANCH", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOCC_BRANCH);
                this.columnAMOUNT_FLAG = new global::System.Data.DataColumn("AMOUNT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAMOUNT_FLAG);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnBEN_CASH_CMP = new global::System.Data.DataColumn("BEN_CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_CASH_CMP);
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
                this.columnCMP_SUFF = new global::System.Data.DataColumn("CMP_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_SUFF);
                this.columnBENEFICIARY_SUFF = new global::System.Data.DataColumn("BENEFICIARY_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_SUFF);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnINTRAGRP_TRANSFER_ID}, true));
                this.columnINTRAGRP_TRANSFER_ID.AutoIncrement = true;
                this.columnINTRAGRP_TRANSFER_ID.AutoIncrementSeed = -1;
                this.columnINTRAGRP_TRANSFER_ID.AutoIncrementStep = -1;
                this.columnINTRAGRP_TRANSFER_ID.AllowDBNull = false;
                this.columnINTRAGRP_TRANSFER_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnSITE_NUMBER.AllowDBNull = false;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnCORRESPONDENT.MaxLength = 11;
                this.columnCUR_PURCHASE_REF.MaxLength = 16;
                this.columnPAID_WARN_CODE.MaxLength = 35;
                this.columnWARN_BANK_CODE.MaxLength = 35;
                this.columnINSTRUCTION_TEXT.MaxLength = 35;
                this.columnCHARGE_ACC.MaxLength = 10;
                this.columnOCC_BRANCH.MaxLength = 8;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnBEN_CASH_CMP.MaxLength = 8;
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
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTRAGRP_TRANSFERRow NewINTRAGRP_TRANSFERRow() {
                return ((INTRAGRP_TRANSFERRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new INTRAGRP_TRANSFERRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(INTRAGRP_TRANSFERRow);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.INTRAGRP_TRANSFERRowChanged != null)) {
                    this.INTRAGRP_TRANSFERRowChanged(this, new INTRAGRP_TRANSFERRowChangeEvent(((INTRAGRP_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.INTRAGRP_TRANSFERRowChanging != null)) {
                    this.INTRAGRP_TRANSFERRowChanging(this, new INTRAGRP_TRANSFERRowChangeEvent(((INTRAGRP_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.INTRAGRP_TRANSFERRowDeleted != null)) {
                    this.INTRAGRP_TRANSFERRowDeleted(this, new INTRAGRP_TRANSFERRowChangeEvent(((INTRAGRP_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.INTRAGRP_TRANSFERRowDeleting != null)) {
                    this.INTRAGRP_TRANSFERRowDeleting(this, new INTRAGRP_TRANSFERRowChangeEvent(((INTRAGRP_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveINTRAGRP_TRANSFERRow(INTRAGRP_TRANSFERRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsInternationalTreasuryTransfers ds = new dsInternationalTreasuryTransfers();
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
                attribute2.FixedValue = "INTRAGRP_TRANSFERDataTable";
                type.Attributes.Add(attribute2);
                type.Particle = sequence;
                global::System.Xml.Schema.XmlSchema dsSchema = ds.GetSchemaSerializable();
                if (xs.Contains(dsSchema.TargetNamespace)) {
                    global::System.IO.MemoryStream s1 = new global::System.IO.MemoryStream();
                    global::System.IO.MemoryStream s2 = new global::System.IO.MemoryStream();
                    try {
                        global::System.Xml.Schema.XmlSchema schema = null;
                        dsSchema.Write(s1);
                        for (global::System.Collections.IEnumerator schemas = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator(); schemas.MoveNext(); ) {
                            schema = ((global::System.Xml.Schema.XmlSchema)(schemas.Current));
                            s2.SetLength(0);
                            schema.Write(s2);
                            if ((s1.Length == s2.Length)) {
                                s1.Position = 0;
                                s2.Position = 0;
                                for (; ((s1.Position != s1.Length) 
                                            && (s1.ReadByte() == s2.ReadByte())); ) {
                                    ;
                                }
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
                xs.Add(dsSchema);
                return type;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public INTRAGRP_TRANSFERDataTable() {
                this.TableName = "INTRAGRP_TRANSFER";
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
        }
    }
}

#pragma warning restore 1591
