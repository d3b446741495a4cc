#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDomesticMatrix")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDomesticMatrix : global::System.Data.DataSet {
        
        private DOMESTIC_MOULDDataTable tableDOMESTIC_MOULD;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsDomesticMatrix() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public DOMESTIC_MOULDDataTable DOMESTIC_MOULD {
            get {
                return this.tableDOMESTIC_MOULD;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsDomesticMatrix cln = ((dsDomesticMatrix)(base.Clone()));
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
            this.tableDOMESTIC_MOULD = ((DOMESTIC_MOULDDataTable)(base.Tables["DOMESTIC_MOULD"]));
            if ((initTable == true)) {
                if ((this.tableDOMESTIC_MOULD != null)) {
                    this.tableDOMESTIC_MOULD.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsDomesticMatrix";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsDomesticMatrix.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableDOMESTIC_MOULD = new DOMESTIC_MOULDDataTable();
            base.Tables.Add(this.tableDOMESTIC_MOULD);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsDomesticMatrix ds = new dsDomesticMatrix();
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
        public delegate void DOMESTIC_MOULDRowChangeEventHandler(object sender, DOMESTIC_MOULDRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class DOMESTIC_MOULDDataTable : global::System.Data.TypedTableBase<DOMESTIC_MOULDRow> {

            
            private global::System.Data.DataColumn columnMOULD_CODE;
            
            private global::System.Data.DataColumn columnLINK_NUMBER;
            
            private global::System.Data.DataColumn columnDESCRIPTION;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnREFERENCE;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CMP;
            
            private global::System.Data.DataColumn columnCMP_CODE;
            
            private global::System.Data.DataColumn columnACC_CODE;
            
            private global::System.Data.DataColumn columnR_ACCOUNT_ID;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnCLIENT_CODE;
            
            private global::System.Data.DataColumn columnR_CLIENT_BANK_ID;
            
            private global::System.Data.DataColumn columnCUR_CODE;
            
            private global::System.Data.DataColumn columnAMOUNT;
            
            private global::System.Data.DataColumn columnRATE;
            
            private global::System.Data.DataColumn columnBUDGET_CODE;
            
            private global::System.Data.DataColumn columnAIM;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE1;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE2;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE3;
            
            private global::System.Data.DataColumn columnPURPOSE_LINE4;
            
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
            
            private global::System.Data.DataColumn columnINVOICE1;
            
            private global::System.Data.DataColumn columnINVOICE2;
            
            private global::System.Data.DataColumn columnINVOICE3;
            
            private global::System.Data.DataColumn columnINVOICE4;
            
            private global::System.Data.DataColumn columnINVOICE5;
            
            private global::System.Data.DataColumn columnINVOICE6;
            
            private global::System.Data.DataColumn columnINVOICE7;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE1;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE2;
            
            private global::System.Data.DataColumn columnVARIOUS_LINE3;
            
            private global::System.Data.DataColumn columnPRIORITY;
            
            private global::System.Data.DataColumn columnBEGINNING_DATE;
            
            private global::System.Data.DataColumn columnPERIODICITY;
            
            private global::System.Data.DataColumn columnGAP;
            
            private global::System.Data.DataColumn columnDEADLINE;
            
            private global::System.Data.DataColumn columnNEXT_EXPIRY;
            
            private global::System.Data.DataColumn columnEXPIRY_ANTICIP;
            
            private global::System.Data.DataColumn columnRANK;
            
            private global::System.Data.DataColumn columnCLIENT_BANK_CUR;
            
            private global::System.Data.DataColumn columnCREATION_DATE;
            
            private global::System.Data.DataColumn columnCREATION_USER_ID;
            
            private global::System.Data.DataColumn columnUPDATE_USER_ID;
            
            private global::System.Data.DataColumn columnUPDATE_DATE;
            
            private global::System.Data.DataColumn columnCOUNTRY_CODE;
            
            private global::System.Data.DataColumn columnECO_CODE;
            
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

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_MOULDRowChangeEventHandler DOMESTIC_MOULDRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_MOULDRowChangeEventHandler DOMESTIC_MOULDRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_MOULDRowChangeEventHandler DOMESTIC_MOULDRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event DOMESTIC_MOULDRowChangeEventHandler DOMESTIC_MOULDRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_MOULDDataTable() {
                this.TableName = "DOMESTIC_MOULD";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DOMESTIC_MOULDDataTable cln = ((DOMESTIC_MOULDDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DOMESTIC_MOULDDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnMOULD_CODE = base.Columns["MOULD_CODE"];
                this.columnLINK_NUMBER = base.Columns["LINK_NUMBER"];
                this.columnDESCRIPTION = base.Columns["DESCRIPTION"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnREFERENCE = base.Columns["REFERENCE"];
                this.columnBENEFICIARY_CMP = base.Columns["BENEFICIARY_CMP"];
                this.columnCMP_CODE = base.Columns["CMP_CODE"];
                this.columnACC_CODE = base.Columns["ACC_CODE"];
                this.columnR_ACCOUNT_ID = base.Columns["R_ACCOUNT_ID"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
                this.columnR_CLIENT_BANK_ID = base.Columns["R_CLIENT_BANK_ID"];
                this.columnCUR_CODE = base.Columns["CUR_CODE"];
                this.columnAMOUNT = base.Columns["AMOUNT"];
                this.columnRATE = base.Columns["RATE"];
                this.columnBUDGET_CODE = base.Columns["BUDGET_CODE"];
                this.columnAIM = base.Columns["AIM"];
                this.columnPURPOSE_LINE1 = base.Columns["PURPOSE_LINE1"];
                this.columnPURPOSE_LINE2 = base.Columns["PURPOSE_LINE2"];
                this.columnPURPOSE_LINE3 = base.Columns["PURPOSE_LINE3"];
                this.columnPURPOSE_LINE4 = base.Columns["PURPOSE_LINE4"];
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
                this.columnINVOICE1 = base.Columns["INVOICE1"];
                this.columnINVOICE2 = base.Columns["INVOICE2"];
                this.columnINVOICE3 = base.Columns["INVOICE3"];
                this.columnINVOICE4 = base.Columns["INVOICE4"];
                this.columnINVOICE5 = base.Columns["INVOICE5"];
                this.columnINVOICE6 = base.Columns["INVOICE6"];
                this.columnINVOICE7 = base.Columns["INVOICE7"];
                this.columnVARIOUS_LINE1 = base.Columns["VARIOUS_LINE1"];
                this.columnVARIOUS_LINE2 = base.Columns["VARIOUS_LINE2"];
                this.columnVARIOUS_LINE3 = base.Columns["VARIOUS_LINE3"];
                this.columnPRIORITY = base.Columns["PRIORITY"];
                this.columnBEGINNING_DATE = base.Columns["BEGINNING_DATE"];
                this.columnPERIODICITY = base.Columns["PERIODICITY"];
                this.columnGAP = base.Columns["GAP"];
                this.columnDEADLINE = base.Columns["DEADLINE"];
                this.columnNEXT_EXPIRY = base.Columns["NEXT_EXPIRY"];
                this.columnEXPIRY_ANTICIP = base.Columns["EXPIRY_ANTICIP"];
                this.columnRANK = base.Columns["RANK"];
                this.columnCLIENT_BANK_CUR = base.Columns["CLIENT_BANK_CUR"];
                this.columnCREATION_DATE = base.Columns["CREATION_DATE"];
                this.columnCREATION_USER_ID = base.Columns["CREATION_USER_ID"];
                this.columnUPDATE_USER_ID = base.Columns["UPDATE_USER_ID"];
                this.columnUPDATE_DATE = base.Columns["UPDATE_DATE"];
                this.columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                this.columnECO_CODE = base.Columns["ECO_CODE"];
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
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnMOULD_CODE = new global::System.Data.DataColumn("MOULD_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMOULD_CODE);
                this.columnLINK_NUMBER = new global::System.Data.DataColumn("LINK_NUMBER", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLINK_NUMBER);
                this.columnDESCRIPTION = new global::System.Data.DataColumn("DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnREFERENCE = new global::System.Data.DataColumn("REFERENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnREFERENCE);
                this.columnBENEFICIARY_CMP = new global::System.Data.DataColumn("BENEFICIARY_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CMP);
                this.columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_CODE);
                this.columnACC_CODE = new global::System.Data.DataColumn("ACC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACC_CODE);
                this.columnR_ACCOUNT_ID = new global::System.Data.DataColumn("R_ACCOUNT_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_ACCOUNT_ID);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_CODE);
                this.columnR_CLIENT_BANK_ID = new global::System.Data.DataColumn("R_CLIENT_BANK_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnR_CLIENT_BANK_ID);
                this.columnCUR_CODE = new global::System.Data.DataColumn("CUR_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCUR_CODE);
                this.columnAMOUNT = new global::System.Data.DataColumn("AMOUNT", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAMOUNT);
                this.columnRATE = new global::System.Data.DataColumn("RATE", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRATE);
                this.columnBUDGET_CODE = new global::System.Data.DataColumn("BUDGET_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBUDGET_CODE);
                this.columnAIM = new global::System.Data.DataColumn("AIM", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAIM);
                this.columnPURPOSE_LINE1 = new global::System.Data.DataColumn("PURPOSE_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE1);
                this.columnPURPOSE_LINE2 = new global::System.Data.DataColumn("PURPOSE_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE2);
                this.columnPURPOSE_LINE3 = new global::System.Data.DataColumn("PURPOSE_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE3);
                this.columnPURPOSE_LINE4 = new global::System.Data.DataColumn("PURPOSE_LINE4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPURPOSE_LINE4);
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
                this.columnVARIOUS_LINE1 = new global::System.Data.DataColumn("VARIOUS_LINE1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE1);
                this.columnVARIOUS_LINE2 = new global::System.Data.DataColumn("VARIOUS_LINE2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE2);
                this.columnVARIOUS_LINE3 = new global::System.Data.DataColumn("VARIOUS_LINE3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVARIOUS_LINE3);
                this.columnPRIORITY = new global::System.Data.DataColumn("PRIORITY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPRIORITY);
                this.columnBEGINNING_DATE = new global::System.Data.DataColumn("BEGINNING_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEGINNING_DATE);
                this.columnPERIODICITY = new global::System.Data.DataColumn("PERIODICITY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPERIODICITY);
                this.columnGAP = new global::System.Data.DataColumn("GAP", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGAP);
                this.columnDEADLINE = new global::System.Data.DataColumn("DEADLINE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDEADLINE);
                this.columnNEXT_EXPIRY = new global::System.Data.DataColumn("NEXT_EXPIRY", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNEXT_EXPIRY);
                this.columnEXPIRY_ANTICIP = new global::System.Data.DataColumn("EXPIRY_ANTICIP", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXPIRY_ANTICIP);
                this.columnRANK = new global::System.Data.DataColumn("RANK", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRANK);
                this.columnCLIENT_BANK_CUR = new global::System.Data.DataColumn("CLIENT_BANK_CUR", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_BANK_CUR);
                this.columnCREATION_DATE = new global::System.Data.DataColumn("CREATION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCREATION_DATE);
                this.columnCREATION_USER_ID = new global::System.Data.DataColumn("CREATION_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCREATION_USER_ID);
                this.columnUPDATE_USER_ID = new global::System.Data.DataColumn("UPDATE_USER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUPDATE_USER_ID);
                this.columnUPDATE_DATE = new global::System.Data.DataColumn("UPDATE_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUPDATE_DATE);
                this.columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOUNTRY_CODE);
                this.columnECO_CODE = new global::System.Data.DataColumn("ECO_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnECO_CODE);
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
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnMOULD_CODE}, true));
                this.columnMOULD_CODE.AllowDBNull = false;
                this.columnMOULD_CODE.Unique = true;
                this.columnLINK_NUMBER.MaxLength = 10;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnREFERENCE.MaxLength = 35;
                this.columnBENEFICIARY_CMP.MaxLength = 8;
                this.columnCMP_CODE.MaxLength = 8;
                this.columnACC_CODE.MaxLength = 10;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnCLIENT_CODE.MaxLength = 10;
                this.columnCUR_CODE.MaxLength = 3;
                this.columnBUDGET_CODE.MaxLength = 10;
                this.columnPURPOSE_LINE1.MaxLength = 35;
                this.columnPURPOSE_LINE2.MaxLength = 35;
                this.columnPURPOSE_LINE3.MaxLength = 35;
                this.columnPURPOSE_LINE4.MaxLength = 35;
                this.columnPAID_WARN_CODE.MaxLength = 35;
                this.columnWARN_BANK_CODE.MaxLength = 35;
                this.columnINVOICE1.MaxLength = 27;
                this.columnINVOICE2.MaxLength = 27;
                this.columnINVOICE3.MaxLength = 27;
                this.columnINVOICE4.MaxLength = 27;
                this.columnINVOICE5.MaxLength = 27;
                this.columnINVOICE6.MaxLength = 27;
                this.columnINVOICE7.MaxLength = 27;
                this.columnVARIOUS_LINE1.MaxLength = 70;
                this.columnVARIOUS_LINE2.MaxLength = 70;
                this.columnVARIOUS_LINE3.MaxLength = 70;
                this.columnCLIENT_BANK_CUR.MaxLength = 3;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnECO_CODE.MaxLength = 8;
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
            public DOMESTIC_MOULDRow NewDOMESTIC_MOULDRow() {
                return ((DOMESTIC_MOULDRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DOMESTIC_MOULDRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DOMESTIC_MOULDRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DOMESTIC_MOULDRowChanged != null)) {
                    this.DOMESTIC_MOULDRowChanged(this, new DOMESTIC_MOULDRowChangeEvent(((DOMESTIC_MOULDRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DOMESTIC_MOULDRowChanging != null)) {
                    this.DOMESTIC_MOULDRowChanging(this, new DOMESTIC_MOULDRowChangeEvent(((DOMESTIC_MOULDRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DOMESTIC_MOULDRowDeleted != null)) {
                    this.DOMESTIC_MOULDRowDeleted(this, new DOMESTIC_MOULDRowChangeEvent(((DOMESTIC_MOULDRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DOMESTIC_MOULDRowDeleting != null)) {
                    this.DOMESTIC_MOULDRowDeleting(this, new DOMESTIC_MOULDRowChangeEvent(((DOMESTIC_MOULDRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveDOMESTIC_MOULDRow(DOMESTIC_MOULDRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsDomesticMatrix ds = new dsDomesticMatrix();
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
                attribute2.FixedValue = "DOMESTIC_MOULDDataTable";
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
        public partial class DOMESTIC_MOULDRow : global::System.Data.DataRow {
            
            private DOMESTIC_MOULDDataTable tableDOMESTIC_MOULD;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal DOMESTIC_MOULDRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableDOMESTIC_MOULD = ((DOMESTIC_MOULDDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class DOMESTIC_MOULDRowChangeEvent : global::System.EventArgs {
            
            private DOMESTIC_MOULDRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_MOULDRowChangeEvent(DOMESTIC_MOULDRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public DOMESTIC_MOULDRow Row {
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
