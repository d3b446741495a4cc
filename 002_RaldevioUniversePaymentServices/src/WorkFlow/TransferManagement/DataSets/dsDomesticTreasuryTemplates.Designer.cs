#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDomesticTreasuryTemplates")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDomesticTreasuryTemplates : global::System.Data.DataSet {
        
        private CASH_MODELDataTable tableCASH_MODEL;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsDomesticTreasuryTemplates() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public CASH_MODELDataTable CASH_MODEL {
            get {
                return this.tableCASH_MODEL;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsDomesticTreasuryTemplates cln = ((dsDomesticTreasuryTemplates)(base.Clone()));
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
            this.tableCASH_MODEL = ((CASH_MODELDataTable)(base.Tables["CASH_MODEL"]));
            if ((initTable == true)) {
                if ((this.tableCASH_MODEL != null)) {
                    this.tableCASH_MODEL.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsDomesticTreasuryTemplates";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsDomesticTreasuryTemplates.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableCASH_MODEL = new CASH_MODELDataTable();
            base.Tables.Add(this.tableCASH_MODEL);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsDomesticTreasuryTemplates ds = new dsDomesticTreasuryTemplates();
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
        public delegate void CASH_MODELRowChangeEventHandler(object sender, CASH_MODELRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class CASH_MODELDataTable : global::System.Data.TypedTableBase<CASH_MODELRow> {

            
            private global::System.Data.DataColumn columnMODEL_CODE;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnLINK_NUMBER;
            
            private global::System.Data.DataColumn columnCMP_CODE;
            
            private global::System.Data.DataColumn columnACC_CODE;
            
            private global::System.Data.DataColumn columnR_ACCOUNT_ID;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnCASH_CMP;
            
            private global::System.Data.DataColumn columnCASH_ACC;
            
            private global::System.Data.DataColumn columnR_CASH_ACCOUNT_ID;
            
            private global::System.Data.DataColumn columnRATE;
            
            private global::System.Data.DataColumn columnAIM;
            
            private global::System.Data.DataColumn columnCHARGE_FLAG;
            
            private global::System.Data.DataColumn columnPAYMENT_MODE;
            
            private global::System.Data.DataColumn columnCUR_CODE;
            
            private global::System.Data.DataColumn columnSELL_BY_DATE;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE1;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE2;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE3;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE4;
            
            private global::System.Data.DataColumn columnBUDGET_CODE;
            
            private global::System.Data.DataColumn columnCOUNTRY_CODE;
            
            private global::System.Data.DataColumn columnECO_CODE;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE1;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE2;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE3;
            
            private global::System.Data.DataColumn columnPAID_WARN;
            
            private global::System.Data.DataColumn columnPAID_WARN_MODE;
            
            private global::System.Data.DataColumn columnPAID_WARN_CODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_FLAG;
            
            private global::System.Data.DataColumn columnWARN_BANK_MODE;
            
            private global::System.Data.DataColumn columnWARN_BANK_CODE;
            
            private global::System.Data.DataColumn columnCONTRACT_PAY;
            
            private global::System.Data.DataColumn columnINTRA_GROUP_PAY;
            
            private global::System.Data.DataColumn columnIDENT_NEEDED_FLAG;
            
            private global::System.Data.DataColumn columnPAYMENT_EXC_FLAG;
            
            private global::System.Data.DataColumn columnINVOICE1;
            
            private global::System.Data.DataColumn columnINVOICE2;
            
            private global::System.Data.DataColumn columnINVOICE3;
            
            private global::System.Data.DataColumn columnINVOICE4;
            
            private global::System.Data.DataColumn columnINVOICE5;
            
            private global::System.Data.DataColumn columnINVOICE6;
            
            private global::System.Data.DataColumn columnINVOICE7;
            
            private global::System.Data.DataColumn columnPRIORITY;
            
            private global::System.Data.DataColumn columnRTGS_FLAG;
            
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
            
            private global::System.Data.DataColumn columnDESCRIPTION;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event CASH_MODELRowChangeEventHandler CASH_MODELRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event CASH_MODELRowChangeEventHandler CASH_MODELRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event CASH_MODELRowChangeEventHandler CASH_MODELRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event CASH_MODELRowChangeEventHandler CASH_MODELRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public CASH_MODELDataTable() {
                this.TableName = "CASH_MODEL";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                CASH_MODELDataTable cln = ((CASH_MODELDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new CASH_MODELDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnMODEL_CODE = base.Columns["MODEL_CODE"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnLINK_NUMBER = base.Columns["LINK_NUMBER"];
                this.columnCMP_CODE = base.Columns["CMP_CODE"];
                this.columnACC_CODE = base.Columns["ACC_CODE"];
                this.columnR_ACCOUNT_ID = base.Columns["R_ACCOUNT_ID"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnCASH_CMP = base.Columns["CASH_CMP"];
                this.columnCASH_ACC = base.Columns["CASH_ACC"];
                this.columnR_CASH_ACCOUNT_ID = base.Columns["R_CASH_ACCOUNT_ID"];
                this.columnRATE = base.Columns["RATE"];
                this.columnAIM = base.Columns["AIM"];
                this.columnCHARGE_FLAG = base.Columns["CHARGE_FLAG"];
                this.columnPAYMENT_MODE = base.Columns["PAYMENT_MODE"];
                this.columnCUR_CODE = base.Columns["CUR_CODE"];
                this.columnSELL_BY_DATE = base.Columns["SELL_BY_DATE"];
                this.columnPURPOSE_LINE1 = base.Columns["PURPOSE_LINE1"];
                this.columnPURPOSE_LINE2 = base.Columns["PURPOSE_LINE2"];
                this.columnPURPOSE_LINE3 = base.Columns["PURPOSE_LINE3"];
                this.columnPURPOSE_LINE4 = base.Columns["PURPOSE_LINE4"];
                this.columnBUDGET_CODE = base.Columns["BUDGET_CODE"];
                this.columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                this.columnECO_CODE = base.Columns["ECO_CODE"];
                this.columnVARIOUS_LINE1 = base.Columns["VARIOUS_LINE1"];
                this.columnVARIOUS_LINE2 = base.Columns["VARIOUS_LINE2"];
                this.columnVARIOUS_LINE3 = base.Columns["VARIOUS_LINE3"];
                this.columnPAID_WARN = base.Columns["PAID_WARN"];
                this.columnPAID_WARN_MODE = base.Columns["PAID_WARN_MODE"];
                this.columnPAID_WARN_CODE = base.Columns["PAID_WARN_CODE"];
                this.columnWARN_BANK_FLAG = base.Columns["WARN_BANK_FLAG"];
                this.columnWARN_BANK_MODE = base.Columns["WARN_BANK_MODE"];
                this.columnWARN_BANK_CODE = base.Columns["WARN_BANK_CODE"];
                this.columnCONTRACT_PAY = base.Columns["CONTRACT_PAY"];
                this.columnINTRA_GROUP_PAY = base.Columns["INTRA_GROUP_PAY"];
                this.columnIDENT_NEEDED_FLAG = base.Columns["IDENT_NEEDED_FLAG"];
                this.columnPAYMENT_EXC_FLAG = base.Columns["PAYMENT_EXC_FLAG"];
                this.columnINVOICE1 = base.Columns["INVOICE1"];
                this.columnINVOICE2 = base.Columns["INVOICE2"];
                this.columnINVOICE3 = base.Columns["INVOICE3"];
                this.columnINVOICE4 = base.Columns["INVOICE4"];
                this.columnINVOICE5 = base.Columns["INVOICE5"];
                this.columnINVOICE6 = base.Columns["INVOICE6"];
                this.columnINVOICE7 = base.Columns["INVOICE7"];
                this.columnPRIORITY = base.Columns["PRIORITY"];
                this.columnRTGS_FLAG = base.Columns["RTGS_FLAG"];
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
                this.columnDESCRIPTION = base.Columns["DESCRIPTION"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnMODEL_CODE = new global::System.Data.DataColumn("MODEL_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMODEL_CODE);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnLINK_NUMBER = new global::System.Data.DataColumn("LINK_NUMBER", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLINK_NUMBER);
                this.columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_CODE);
                this.columnACC_CODE = new global::System.Data.DataColumn("ACC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACC_CODE);
                this.columnR_ACCOUNT_ID = new global::System.Data.DataColumn("R_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_ACCOUNT_ID);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnCASH_CMP = new global::System.Data.DataColumn("CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_CMP);
                this.columnCASH_ACC = new global::System.Data.DataColumn("CASH_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_ACC);
                this.columnR_CASH_ACCOUNT_ID = new global::System.Data.DataColumn("R_CASH_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CASH_ACCOUNT_ID);
                this.columnRATE = new global::System.Data.DataColumn("RATE", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.columnCHARGE_FLAG = new global::System.Data.DataColumn("CHARGE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCHARGE_FLAG);
                this.columnPAYMENT_MODE = new global::System.Data.DataColumn("PAYMENT_MODE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_MODE);
                this.columnCUR_CODE = new global::System.Data.DataColumn("CUR_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_CODE);
                this.columnSELL_BY_DATE = new global::System.Data.DataColumn("SELL_BY_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSELL_BY_DATE);
                this.columnPURPOSE_LINE1 = new global::System.Data.DataColumn("PURPOSE_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE1);
                this.columnPURPOSE_LINE2 = new global::System.Data.DataColumn("PURPOSE_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE2);
                this.columnPURPOSE_LINE3 = new global::System.Data.DataColumn("PURPOSE_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE3);
                this.columnPURPOSE_LINE4 = new global::System.Data.DataColumn("PURPOSE_LINE4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE4);
                this.columnBUDGET_CODE = new global::System.Data.DataColumn("BUDGET_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBUDGET_CODE);
                this.columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOUNTRY_CODE);
                this.columnECO_CODE = new global::System.Data.DataColumn("ECO_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnECO_CODE);
                this.columnVARIOUS_LINE1 = new global::System.Data.DataColumn("VARIOUS_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE1);
                this.columnVARIOUS_LINE2 = new global::System.Data.DataColumn("VARIOUS_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE2);
                this.columnVARIOUS_LINE3 = new global::System.Data.DataColumn("VARIOUS_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE3);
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
                this.columnIDENT_NEEDED_FLAG = new global::System.Data.DataColumn("IDENT_NEEDED_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIDENT_NEEDED_FLAG);
                this.columnPAYMENT_EXC_FLAG = new global::System.Data.DataColumn("PAYMENT_EXC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_EXC_FLAG);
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
                this.columnPRIORITY = new global::System.Data.DataColumn("PRIORITY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPRIORITY);
                this.columnRTGS_FLAG = new global::System.Data.DataColumn("RTGS_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRTGS_FLAG);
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
                this.columnDESCRIPTION = new global::System.Data.DataColumn("DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnMODEL_CODE}, true));
                this.columnMODEL_CODE.AllowDBNull = false;
                this.columnMODEL_CODE.Unique = true;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnLINK_NUMBER.MaxLength = 10;
                this.columnCMP_CODE.MaxLength = 8;
                this.columnACC_CODE.MaxLength = 10;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnCASH_CMP.MaxLength = 8;
                this.columnCASH_ACC.MaxLength = 10;
                this.columnCUR_CODE.MaxLength = 3;
                this.columnPURPOSE_LINE1.MaxLength = 35;
                this.columnPURPOSE_LINE2.MaxLength = 35;
                this.columnPURPOSE_LINE3.MaxLength = 35;
                this.columnPURPOSE_LINE4.MaxLength = 35;
                this.columnBUDGET_CODE.MaxLength = 10;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnECO_CODE.MaxLength = 8;
                this.columnVARIOUS_LINE1.MaxLength = 70;
                this.columnVARIOUS_LINE2.MaxLength = 70;
                this.columnVARIOUS_LINE3.MaxLength = 70;
                this.columnPAID_WARN_CODE.MaxLength = 35;
                this.columnWARN_BANK_CODE.MaxLength = 35;
                this.columnINVOICE1.MaxLength = 27;
                this.columnINVOICE2.MaxLength = 27;
                this.columnINVOICE3.MaxLength = 27;
                this.columnINVOICE4.MaxLength = 27;
                this.columnINVOICE5.MaxLength = 27;
                this.columnINVOICE6.MaxLength = 27;
                this.columnINVOICE7.MaxLength = 27;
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
            public CASH_MODELRow NewCASH_MODELRow() {
                return ((CASH_MODELRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new CASH_MODELRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(CASH_MODELRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.CASH_MODELRowChanged != null)) {
                    this.CASH_MODELRowChanged(this, new CASH_MODELRowChangeEvent(((CASH_MODELRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.CASH_MODELRowChanging != null)) {
                    this.CASH_MODELRowChanging(this, new CASH_MODELRowChangeEvent(((CASH_MODELRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.CASH_MODELRowDeleted != null)) {
                    this.CASH_MODELRowDeleted(this, new CASH_MODELRowChangeEvent(((CASH_MODELRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.CASH_MODELRowDeleting != null)) {
                    this.CASH_MODELRowDeleting(this, new CASH_MODELRowChangeEvent(((CASH_MODELRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveCASH_MODELRow(CASH_MODELRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsDomesticTreasuryTemplates ds = new dsDomesticTreasuryTemplates();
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
                attribute2.FixedValue = "CASH_MODELDataTable";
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
        public partial class CASH_MODELRow : global::System.Data.DataRow {
            
            private CASH_MODELDataTable tableCASH_MODEL;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal CASH_MODELRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableCASH_MODEL = ((CASH_MODELDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class CASH_MODELRowChangeEvent : global::System.EventArgs {
            
            private CASH_MODELRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public CASH_MODELRowChangeEvent(CASH_MODELRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public CASH_MODELRow Row {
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
