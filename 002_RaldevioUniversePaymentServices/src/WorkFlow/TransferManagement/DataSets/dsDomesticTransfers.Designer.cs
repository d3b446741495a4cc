#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDomesticTransfers")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDomesticTransfers : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class DOMESTIC_TRANSFERDataTable : global::System.Data.TypedTableBase<DOMESTIC_TRANSFERRow> {
            
            private global::System.Data.DataColumn columnDOMESTIC_TRANSFER_ID;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnRATE;
            
            private global::System.Data.DataColumn columnSELL_BY_DATE;
            
            private global::System.Data.DataColumn columnAIM;
            
            private global::System.Data.DataColumn columnCHARGE_FLAG;
            
            private global::System.Data.DataColumn columnPAYMENT_MODE;
            
            private global::System.Data.DataColumn columnPAID_WARN_FLAG;
            
            private global::System.Data.DataColumn columnPAID_WARN_MODE;
            
            private global::System.Data.DataColumn columnPAID_WARN_CODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_FLAG;
            
            private global::System.Data.DataColumn columnWARN_BANK_MODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_CODE;
            
            private global::System.Data.DataColumn columnCONTRACT_PAY;
            
            private global::System.Data.DataColumn columnINTRA_GROUP_PAY;
            
            private global::System.Data.DataColumn columnIDENT_FLAG;
            
            private global::System.Data.DataColumn columnPAY_EXC_FLAG;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE3;
            
            private global::System.Data.DataColumn columnINVOICE1;
            
            private global::System.Data.DataColumn columnINVOICE2;
            
            private global::System.Data.DataColumn columnINVOICE3;
            
            private global::System.Data.DataColumn columnINVOICE4;
            
            private global::System.Data.DataColumn columnINVOICE5;
            
            private global::System.Data.DataColumn columnINVOICE6;
            
            private global::System.Data.DataColumn columnINVOICE7;
            
            private global::System.Data.DataColumn columnTICKET_FLAG;
            
            private global::System.Data.DataColumn columnCONFIRM_FLAG;
            
            private global::System.Data.DataColumn columnDEPOSIT_FLAG;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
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
            
            private global::System.Data.DataColumn columnPRIORITY;
            
            private global::System.Data.DataColumn columnDUE_DATE;
            
            private global::System.Data.DataColumn columnDIRECT_FLAG;
            
            private global::System.Data.DataColumn columnBENEF_REFER;
            
            private global::System.Data.DataColumn columnFINOPER_FLAG;
            
            private global::System.Data.DataColumn columnNIF;
            
            private global::System.Data.DataColumn columnNOF;
            
            private global::System.Data.DataColumn columnCMP_SUFF;
            
            private global::System.Data.DataColumn columnBENEFICIARY_SUFF;
            
            private global::System.Data.DataColumn columnISIN_CODE;
            
            private global::System.Data.DataColumn columnRTGS_FLAG;
            
            private global::System.Data.DataColumn columnPURPOSE2;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_TRANSFERRowChangeEventHandler DOMESTIC_TRANSFERRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_TRANSFERRowChangeEventHandler DOMESTIC_TRANSFERRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_TRANSFERRowChangeEventHandler DOMESTIC_TRANSFERRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_TRANSFERRowChangeEventHandler DOMESTIC_TRANSFERRowDeleted;
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnDOMESTIC_TRANSFER_ID = base.Columns["DOMESTIC_TRANSFER_ID"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnRATE = base.Columns["RATE"];
                this.columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                this.columnAIM = base.Columns["AIM"];
                this.columnCHARGE_FLAG = base.Columns["CHARGE_FLAG"];
                this.columnPAYMENT_MODE = base.Columns["PAYMENT_MODE"];
                this.columnPAID_WARN_FLAG = base.Columns["PAID_WARN_FLAG"];
                this.columnPAID_WARN_MODE = base.Columns["PAID_WARN_MODE"];
                this.columnPAID_WARN_CODE = base.Columns["PAID_WARN_CODE"];
                this.columnWARN_BANK_FLAG = base.Columns["WARN_BANK_FLAG"];
                this.columnWARN_BANK_MODE = base.Columns["WARN_BANK_MODE"];
                this.columnWARN_BANK_CODE = base.Columns["WARN_BANK_CODE"];
                this.columnCONTRACT_PAY = base.Columns["CONTRACT_PAY"];
                this.columnINTRA_GROUP_PAY = base.Columns["INTRA_GROUP_PAY"];
                this.columnIDENT_FLAG = base.Columns["IDENT_FLAG"];
                this.columnPAY_EXC_FLAG = base.Columns["PAY_EXC_FLAG"];
                this.columnVARIOUS_LINE3 = base.Columns["VARIOUS_LINE3"];
                this.columnINVOICE1 = base.Columns["INVOICE1"];
                this.columnINVOICE2 = base.Columns["INVOICE2"];
                this.columnINVOICE3 = base.Columns["INVOICE3"];
                this.columnINVOICE4 = base.Columns["INVOICE4"];
                this.columnINVOICE5 = base.Columns["INVOICE5"];
                this.columnINVOICE6 = base.Columns["INVOICE6"];
                this.columnINVOICE7 = base.Columns["INVOICE7"];
                this.columnTICKET_FLAG = base.Columns["TICKET_FLAG"];
                this.columnCONFIRM_FLAG = base.Columns["CONFIRM_FLAG"];
                this.columnDEPOSIT_FLAG = base.Columns["DEPOSIT_FLAG"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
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
                this.columnPRIORITY = base.Columns["PRIORITY"];
                this.columnDUE_DATE = base.Columns["DUE_DATE"];
                this.columnDIRECT_FLAG = base.Columns["DIRECT_FLAG"];
                this.columnBENEF_REFER = base.Columns["BENEF_REFER"];
                this.columnFINOPER_FLAG = base.Columns["FINOPER_FLAG"];
                this.columnNIF = base.Columns["NIF"];
                this.columnNOF = base.Columns["NOF"];
                this.columnCMP_SUFF = base.Columns["CMP_SUFF"];
                this.columnBENEFICIARY_SUFF = base.Columns["BENEFICIARY_SUFF"];
                this.columnISIN_CODE = base.Columns["ISIN_CODE"];
                this.columnRTGS_FLAG = base.Columns["RTGS_FLAG"];
                this.columnPURPOSE2 = base.Columns["PURPOSE2"];
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnDOMESTIC_TRANSFER_ID = new global::System.Data.DataColumn("DOMESTIC_TRANSFER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDOMESTIC_TRANSFER_ID);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnRATE = new global::System.Data.DataColumn("RATE", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE);
                this.columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSELL_BY_DATE);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.columnCHARGE_FLAG = new global::System.Data.DataColumn("CHARGE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_FLAG);
                this.columnPAYMENT_MODE = new global::System.Data.DataColumn("PAYMENT_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_MODE);
                this.columnPAID_WARN_FLAG = new global::System.Data.DataColumn("PAID_WARN_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAID_WARN_FLAG);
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
                this.columnIDENT_FLAG = new global::System.Data.DataColumn("IDENT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIDENT_FLAG);
                this.columnPAY_EXC_FLAG = new global::System.Data.DataColumn("PAY_EXC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAY_EXC_FLAG);
                this.columnVARIOUS_LINE3 = new global::System.Data.DataColumn("VARIOUS_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE3);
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
                this.columnINVOICE6 = new global::System.Data.DataColumn("INVOICE6", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE6);
                this.columnINVOICE7 = new global::System.Data.DataColumn("INVOICE7", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE7);
                this.columnTICKET_FLAG = new global::System.Data.DataColumn("TICKET_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTICKET_FLAG);
                this.columnCONFIRM_FLAG = new global::System.Data.DataColumn("CONFIRM_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCONFIRM_FLAG);
                this.columnDEPOSIT_FLAG = new global::System.Data.DataColumn("DEPOSIT_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEPOSIT_FLAG);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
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
                this.columnPRIORITY = new global::System.Data.DataColumn("PRIORITY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPRIORITY);
                this.columnDUE_DATE = new global::System.Data.DataColumn("DUE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDUE_DATE);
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
                this.columnCMP_SUFF = new global::System.Data.DataColumn("CMP_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_SUFF);
                this.columnBENEFICIARY_SUFF = new global::System.Data.DataColumn("BENEFICIARY_SUFF", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_SUFF);
                this.columnISIN_CODE = new global::System.Data.DataColumn("ISIN_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnISIN_CODE);
                this.columnRTGS_FLAG = new global::System.Data.DataColumn("RTGS_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRTGS_FLAG);
                this.columnPURPOSE2 = new global::System.Data.DataColumn("PURPOSE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE2);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnDOMESTIC_TRANSFER_ID}, true));
                this.columnDOMESTIC_TRANSFER_ID.AutoIncrement = true;
                this.columnDOMESTIC_TRANSFER_ID.AutoIncrementSeed = -1;
                this.columnDOMESTIC_TRANSFER_ID.AutoIncrementStep = -1;
                this.columnDOMESTIC_TRANSFER_ID.AllowDBNull = false;
                this.columnDOMESTIC_TRANSFER_ID.Unique = true;
                this.columnPAYMENT_CODE.AllowDBNull = false;
                this.columnPAYMENT_CODE.MaxLength = 13;
                this.columnSITE_NUMBER.AllowDBNull = false;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnPAID_WARN_CODE.MaxLength = 35;
                this.columnWARN_BANK_CODE.MaxLength = 35;
                this.columnVARIOUS_LINE3.MaxLength = 70;
                this.columnINVOICE1.MaxLength = 27;
                this.columnINVOICE2.MaxLength = 27;
                this.columnINVOICE3.MaxLength = 27;
                this.columnINVOICE4.MaxLength = 27;
                this.columnINVOICE5.MaxLength = 27;
                this.columnINVOICE6.MaxLength = 27;
                this.columnINVOICE7.MaxLength = 27;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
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
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_TRANSFERRow NewDOMESTIC_TRANSFERRow() {
                return ((DOMESTIC_TRANSFERRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DOMESTIC_TRANSFERRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DOMESTIC_TRANSFERRow);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DOMESTIC_TRANSFERRowChanged != null)) {
                    this.DOMESTIC_TRANSFERRowChanged(this, new DOMESTIC_TRANSFERRowChangeEvent(((DOMESTIC_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DOMESTIC_TRANSFERRowChanging != null)) {
                    this.DOMESTIC_TRANSFERRowChanging(this, new DOMESTIC_TRANSFERRowChangeEvent(((DOMESTIC_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DOMESTIC_TRANSFERRowDeleted != null)) {
                    this.DOMESTIC_TRANSFERRowDeleted(this, new DOMESTIC_TRANSFERRowChangeEvent(((DOMESTIC_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DOMESTIC_TRANSFERRowDeleting != null)) {
                    this.DOMESTIC_TRANSFERRowDeleting(this, new DOMESTIC_TRANSFERRowChangeEvent(((DOMESTIC_TRANSFERRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveDOMESTIC_TRANSFERRow(DOMESTIC_TRANSFERRow row) {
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
                attribute2.FixedValue = "DOMESTIC_TRANSFERDataTable";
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
            public DOMESTIC_TRANSFERDataTable() {
                this.TableName = "DOMESTIC_TRANSFER";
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
                DOMESTIC_TRANSFERDataTable cln = ((DOMESTIC_TRANSFERDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DOMESTIC_TRANSFERDataTable();
            }
        }
        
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
            public PAYMENTDataTable() {
                this.TableName = "PAYMENT";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal PAYMENTDataTable(global::System.Data.DataTable table) {
                this.TableName = table.TableName;
                if ((table.CaseSensitive != table.DataSet.CaseSensitive)) {
                    this.CaseSensitive = table.CaseSensitive;
                }
                if ((table.Locale.ToString() != table.DataSet.Locale.ToString())) {
                    this.Locale = table.Locale;
                }
                if ((table.Namespace != table.DataSet.Namespace)) {
                    this.Namespace = table.Namespace;
                }
                this.Prefix = table.Prefix;
                this.MinimumCapacity = table.MinimumCapacity;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected PAYMENTDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : 
                    base(info, context) {
                this.InitVars();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn PAYMENT_IDColumn {
                get {
                    return this.columnPAYMENT_ID;
                }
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
            public global::System.Data.DataColumn SITE_NUMBERColumn {
                get {
                    return this.columnSITE_NUMBER;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public global::System.Data.DataColumn CHARGE_ACCColumn {
                get {
                    return this.columnCHARGE_ACC;
                }
            }
        }
        
        private PAYMENTDataTable tablePAYMENT;
        
        private DOMESTIC_TRANSFERDataTable tableDOMESTIC_TRANSFER;
        
        private PAYMENT_SEALINGDataTable tablePAYMENT_SEALING;
        
        private global::System.Data.DataRelation relationPAYMENT_DOMESTIC_TRANSFER;
        
        private global::System.Data.DataRelation relationPAYMENT_PAYMENT_SEALING;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsDomesticTransfers() {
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
        public DOMESTIC_TRANSFERDataTable DOMESTIC_TRANSFER {
            get {
                return this.tableDOMESTIC_TRANSFER;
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
            dsDomesticTransfers cln = ((dsDomesticTransfers)(base.Clone()));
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
            this.tableDOMESTIC_TRANSFER = ((DOMESTIC_TRANSFERDataTable)(base.Tables["DOMESTIC_TRANSFER"]));
            if ((initTable == true)) {
                if ((this.tableDOMESTIC_TRANSFER != null)) {
                    this.tableDOMESTIC_TRANSFER.InitVars();
                }
            }
            this.tablePAYMENT_SEALING = ((PAYMENT_SEALINGDataTable)(base.Tables["PAYMENT_SEALING"]));
            if ((initTable == true)) {
                if ((this.tablePAYMENT_SEALING != null)) {
                    this.tablePAYMENT_SEALING.InitVars();
                }
            }
            this.relationPAYMENT_DOMESTIC_TRANSFER = this.Relations["PAYMENT_DOMESTIC_TRANSFER"];
            this.relationPAYMENT_PAYMENT_SEALING = this.Relations["PAYMENT_PAYMENT_SEALING"];
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsDomesticTransfers";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsDomesticTransfers.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tablePAYMENT = new PAYMENTDataTable();
            base.Tables.Add(this.tablePAYMENT);
            this.tableDOMESTIC_TRANSFER = new DOMESTIC_TRANSFERDataTable();
            base.Tables.Add(this.tableDOMESTIC_TRANSFER);
            this.tablePAYMENT_SEALING = new PAYMENT_SEALINGDataTable();
            base.Tables.Add(this.tablePAYMENT_SEALING);
            this.relationPAYMENT_DOMESTIC_TRANSFER = new global::System.Data.DataRelation("PAYMENT_DOMESTIC_TRANSFER", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tableDOMESTIC_TRANSFER.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_DOMESTIC_TRANSFER);
            this.relationPAYMENT_PAYMENT_SEALING = new global::System.Data.DataRelation("PAYMENT_PAYMENT_SEALING", new global::System.Data.DataColumn[] {
                        this.tablePAYMENT.PAYMENT_CODEColumn}, new global::System.Data.DataColumn[] {
                        this.tablePAYMENT_SEALING.PAYMENT_CODEColumn}, false);
            this.Relations.Add(this.relationPAYMENT_PAYMENT_SEALING);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsDomesticTransfers ds = new dsDomesticTransfers();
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
        public delegate void DOMESTIC_TRANSFERRowChangeEventHandler(object sender, DOMESTIC_TRANSFERRowChangeEvent e);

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
        public partial class DOMESTIC_TRANSFERRow : global::System.Data.DataRow {
            
            private DOMESTIC_TRANSFERDataTable tableDOMESTIC_TRANSFER;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal DOMESTIC_TRANSFERRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableDOMESTIC_TRANSFER = ((DOMESTIC_TRANSFERDataTable)(this.Table));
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
        public class DOMESTIC_TRANSFERRowChangeEvent : global::System.EventArgs {
            
            private DOMESTIC_TRANSFERRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_TRANSFERRowChangeEvent(DOMESTIC_TRANSFERRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_TRANSFERRow Row {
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
