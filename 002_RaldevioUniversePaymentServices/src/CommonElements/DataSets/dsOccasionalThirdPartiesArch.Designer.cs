#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.CommonElements.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOccasionalThirdPartiesArch")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOccasionalThirdPartiesArch {
        
        private THP_EXTRAS_ARCHDataTable tableTHP_EXTRAS_ARCH;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsOccasionalThirdPartiesArch() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public THP_EXTRAS_ARCHDataTable THP_EXTRAS_ARCH {
            get {
                return this.tableTHP_EXTRAS_ARCH;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsOccasionalThirdPartiesArch cln = ((dsOccasionalThirdPartiesArch)(base.Clone()));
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
            this.tableTHP_EXTRAS_ARCH = ((THP_EXTRAS_ARCHDataTable)(base.Tables["THP_EXTRAS_ARCH"]));
            if ((initTable == true)) {
                if ((this.tableTHP_EXTRAS_ARCH != null)) {
                    this.tableTHP_EXTRAS_ARCH.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsOccasionalThirdPartiesArch";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsOccasionalThirdPartiesArch.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableTHP_EXTRAS_ARCH = new THP_EXTRAS_ARCHDataTable();
            base.Tables.Add(this.tableTHP_EXTRAS_ARCH);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsOccasionalThirdPartiesArch ds = new dsOccasionalThirdPartiesArch();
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
        public delegate void THP_EXTRAS_ARCHRowChangeEventHandler(object sender, THP_EXTRAS_ARCHRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class THP_EXTRAS_ARCHDataTable : global::System.Data.TypedTableBase<THP_EXTRAS_ARCHRow> {

            
            private global::System.Data.DataColumn columnTHP_EXTRAS_ARCH_ID;
            
            private global::System.Data.DataColumn columnDESCRIPTION;
            
            private global::System.Data.DataColumn columnTHP_LEGAL_CODE;
            
            private global::System.Data.DataColumn columnTHP_ID_TYPE;
            
            private global::System.Data.DataColumn columnTHP_ID;
            
            private global::System.Data.DataColumn columnTHP_RESID_FLAG;
            
            private global::System.Data.DataColumn columnADDRESS_1;
            
            private global::System.Data.DataColumn columnADDRESS_2;
            
            private global::System.Data.DataColumn columnADDRESS_3;
            
            private global::System.Data.DataColumn columnADDRESS_4;
            
            private global::System.Data.DataColumn columnAREA;
            
            private global::System.Data.DataColumn columnCOUNTRY_CODE;
            
            private global::System.Data.DataColumn columnBANK_BIC_CODE;
            
            private global::System.Data.DataColumn columnBANK_ID_TYPE;
            
            private global::System.Data.DataColumn columnBANK_ID;
            
            private global::System.Data.DataColumn columnBANK_DOMICILIATION;
            
            private global::System.Data.DataColumn columnBANK_DESCRIPTION;
            
            private global::System.Data.DataColumn columnBANK_CUR_CODE;
            
            private global::System.Data.DataColumn columnBANK_ADDRESS_1;
            
            private global::System.Data.DataColumn columnBANK_ADDRESS_2;
            
            private global::System.Data.DataColumn columnBANK_ADDRESS_3;
            
            private global::System.Data.DataColumn columnBANK_ADDRESS_4;
            
            private global::System.Data.DataColumn columnBANK_AREA;
            
            private global::System.Data.DataColumn columnBANK_COUNTRY_CODE;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnPAYMENT_TYPE;
            
            private global::System.Data.DataColumn columnAM_NUMBER;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event THP_EXTRAS_ARCHRowChangeEventHandler THP_EXTRAS_ARCHRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event THP_EXTRAS_ARCHRowChangeEventHandler THP_EXTRAS_ARCHRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event THP_EXTRAS_ARCHRowChangeEventHandler THP_EXTRAS_ARCHRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event THP_EXTRAS_ARCHRowChangeEventHandler THP_EXTRAS_ARCHRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public THP_EXTRAS_ARCHDataTable() {
                this.TableName = "THP_EXTRAS_ARCH";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                THP_EXTRAS_ARCHDataTable cln = ((THP_EXTRAS_ARCHDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new THP_EXTRAS_ARCHDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnTHP_EXTRAS_ARCH_ID = base.Columns["THP_EXTRAS_ARCH_ID"];
                this.columnDESCRIPTION = base.Columns["DESCRIPTION"];
                this.columnTHP_LEGAL_CODE = base.Columns["THP_LEGAL_CODE"];
                this.columnTHP_ID_TYPE = base.Columns["THP_ID_TYPE"];
                this.columnTHP_ID = base.Columns["THP_ID"];
                this.columnTHP_RESID_FLAG = base.Columns["THP_RESID_FLAG"];
                this.columnADDRESS_1 = base.Columns["ADDRESS_1"];
                this.columnADDRESS_2 = base.Columns["ADDRESS_2"];
                this.columnADDRESS_3 = base.Columns["ADDRESS_3"];
                this.columnADDRESS_4 = base.Columns["ADDRESS_4"];
                this.columnAREA = base.Columns["AREA"];
                this.columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                this.columnBANK_BIC_CODE = base.Columns["BANK_BIC_CODE"];
                this.columnBANK_ID_TYPE = base.Columns["BANK_ID_TYPE"];
                this.columnBANK_ID = base.Columns["BANK_ID"];
                this.columnBANK_DOMICILIATION = base.Columns["BANK_DOMICILIATION"];
                this.columnBANK_DESCRIPTION = base.Columns["BANK_DESCRIPTION"];
                this.columnBANK_CUR_CODE = base.Columns["BANK_CUR_CODE"];
                this.columnBANK_ADDRESS_1 = base.Columns["BANK_ADDRESS_1"];
                this.columnBANK_ADDRESS_2 = base.Columns["BANK_ADDRESS_2"];
                this.columnBANK_ADDRESS_3 = base.Columns["BANK_ADDRESS_3"];
                this.columnBANK_ADDRESS_4 = base.Columns["BANK_ADDRESS_4"];
                this.columnBANK_AREA = base.Columns["BANK_AREA"];
                this.columnBANK_COUNTRY_CODE = base.Columns["BANK_COUNTRY_CODE"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnPAYMENT_TYPE = base.Columns["PAYMENT_TYPE"];
                this.columnAM_NUMBER = base.Columns["AM_NUMBER"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnTHP_EXTRAS_ARCH_ID = new global::System.Data.DataColumn("THP_EXTRAS_ARCH_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_EXTRAS_ARCH_ID);
                this.columnDESCRIPTION = new global::System.Data.DataColumn("DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION);
                this.columnTHP_LEGAL_CODE = new global::System.Data.DataColumn("THP_LEGAL_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_LEGAL_CODE);
                this.columnTHP_ID_TYPE = new global::System.Data.DataColumn("THP_ID_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_ID_TYPE);
                this.columnTHP_ID = new global::System.Data.DataColumn("THP_ID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_ID);
                this.columnTHP_RESID_FLAG = new global::System.Data.DataColumn("THP_RESID_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_RESID_FLAG);
                this.columnADDRESS_1 = new global::System.Data.DataColumn("ADDRESS_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADDRESS_1);
                this.columnADDRESS_2 = new global::System.Data.DataColumn("ADDRESS_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADDRESS_2);
                this.columnADDRESS_3 = new global::System.Data.DataColumn("ADDRESS_3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADDRESS_3);
                this.columnADDRESS_4 = new global::System.Data.DataColumn("ADDRESS_4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADDRESS_4);
                this.columnAREA = new global::System.Data.DataColumn("AREA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAREA);
                this.columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOUNTRY_CODE);
                this.columnBANK_BIC_CODE = new global::System.Data.DataColumn("BANK_BIC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_BIC_CODE);
                this.columnBANK_ID_TYPE = new global::System.Data.DataColumn("BANK_ID_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ID_TYPE);
                this.columnBANK_ID = new global::System.Data.DataColumn("BANK_ID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ID);
                this.columnBANK_DOMICILIATION = new global::System.Data.DataColumn("BANK_DOMICILIATION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_DOMICILIATION);
                this.columnBANK_DESCRIPTION = new global::System.Data.DataColumn("BANK_DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_DESCRIPTION);
                this.columnBANK_CUR_CODE = new global::System.Data.DataColumn("BANK_CUR_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_CUR_CODE);
                this.columnBANK_ADDRESS_1 = new global::System.Data.DataColumn("BANK_ADDRESS_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ADDRESS_1);
                this.columnBANK_ADDRESS_2 = new global::System.Data.DataColumn("BANK_ADDRESS_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ADDRESS_2);
                this.columnBANK_ADDRESS_3 = new global::System.Data.DataColumn("BANK_ADDRESS_3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ADDRESS_3);
                this.columnBANK_ADDRESS_4 = new global::System.Data.DataColumn("BANK_ADDRESS_4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_ADDRESS_4);
                this.columnBANK_AREA = new global::System.Data.DataColumn("BANK_AREA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_AREA);
                this.columnBANK_COUNTRY_CODE = new global::System.Data.DataColumn("BANK_COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBANK_COUNTRY_CODE);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnPAYMENT_TYPE = new global::System.Data.DataColumn("PAYMENT_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_TYPE);
                this.columnAM_NUMBER = new global::System.Data.DataColumn("AM_NUMBER", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAM_NUMBER);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnTHP_EXTRAS_ARCH_ID}, true));
                this.columnTHP_EXTRAS_ARCH_ID.AutoIncrement = true;
                this.columnTHP_EXTRAS_ARCH_ID.AutoIncrementSeed = -1;
                this.columnTHP_EXTRAS_ARCH_ID.AutoIncrementStep = -1;
                this.columnTHP_EXTRAS_ARCH_ID.AllowDBNull = false;
                this.columnTHP_EXTRAS_ARCH_ID.Unique = true;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnPAYMENT_CODE.MaxLength = 13;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public THP_EXTRAS_ARCHRow NewTHP_EXTRAS_ARCHRow() {
                return ((THP_EXTRAS_ARCHRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new THP_EXTRAS_ARCHRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(THP_EXTRAS_ARCHRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.THP_EXTRAS_ARCHRowChanged != null)) {
                    this.THP_EXTRAS_ARCHRowChanged(this, new THP_EXTRAS_ARCHRowChangeEvent(((THP_EXTRAS_ARCHRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.THP_EXTRAS_ARCHRowChanging != null)) {
                    this.THP_EXTRAS_ARCHRowChanging(this, new THP_EXTRAS_ARCHRowChangeEvent(((THP_EXTRAS_ARCHRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.THP_EXTRAS_ARCHRowDeleted != null)) {
                    this.THP_EXTRAS_ARCHRowDeleted(this, new THP_EXTRAS_ARCHRowChangeEvent(((THP_EXTRAS_ARCHRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.THP_EXTRAS_ARCHRowDeleting != null)) {
                    this.THP_EXTRAS_ARCHRowDeleting(this, new THP_EXTRAS_ARCHRowChangeEvent(((THP_EXTRAS_ARCHRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveTHP_EXTRAS_ARCHRow(THP_EXTRAS_ARCHRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsOccasionalThirdPartiesArch ds = new dsOccasionalThirdPartiesArch();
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
                attribute2.FixedValue = "THP_EXTRAS_ARCHDataTable";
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
        public partial class THP_EXTRAS_ARCHRow : global::System.Data.DataRow {
            
            private THP_EXTRAS_ARCHDataTable tableTHP_EXTRAS_ARCH;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal THP_EXTRAS_ARCHRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableTHP_EXTRAS_ARCH = ((THP_EXTRAS_ARCHDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class THP_EXTRAS_ARCHRowChangeEvent : global::System.EventArgs {
            
            private THP_EXTRAS_ARCHRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public THP_EXTRAS_ARCHRowChangeEvent(THP_EXTRAS_ARCHRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public THP_EXTRAS_ARCHRow Row {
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
