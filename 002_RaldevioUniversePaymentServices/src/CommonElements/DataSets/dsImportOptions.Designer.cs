#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.CommonElements.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsImportOptions")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsImportOptions : global::System.Data.DataSet {
        
        private TRANSACTION_IMPORT_OPTIONSDataTable tableTRANSACTION_IMPORT_OPTIONS;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsImportOptions() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public TRANSACTION_IMPORT_OPTIONSDataTable TRANSACTION_IMPORT_OPTIONS {
            get {
                return this.tableTRANSACTION_IMPORT_OPTIONS;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsImportOptions cln = ((dsImportOptions)(base.Clone()));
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
            this.tableTRANSACTION_IMPORT_OPTIONS = ((TRANSACTION_IMPORT_OPTIONSDataTable)(base.Tables["TRANSACTION_IMPORT_OPTIONS"]));
            if ((initTable == true)) {
                if ((this.tableTRANSACTION_IMPORT_OPTIONS != null)) {
                    this.tableTRANSACTION_IMPORT_OPTIONS.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsImportOptions";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsImportOptions.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableTRANSACTION_IMPORT_OPTIONS = new TRANSACTION_IMPORT_OPTIONSDataTable();
            base.Tables.Add(this.tableTRANSACTION_IMPORT_OPTIONS);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsImportOptions ds = new dsImportOptions();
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
        public delegate void TRANSACTION_IMPORT_OPTIONSRowChangeEventHandler(object sender, TRANSACTION_IMPORT_OPTIONSRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class TRANSACTION_IMPORT_OPTIONSDataTable : global::System.Data.TypedTableBase<TRANSACTION_IMPORT_OPTIONSRow> {

            
            private global::System.Data.DataColumn columnTRANSACTION_IMPORT_OPTIONS_ID;
            
            private global::System.Data.DataColumn columnTRANSACTION_TYPE;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnSTRUCTURE_FLAG;
            
            private global::System.Data.DataColumn columnLEVEL_FLAG;
            
            private global::System.Data.DataColumn columnTHP_CREATE_FLAG;
            
            private global::System.Data.DataColumn columnTHP_UPDATE_FLAG;
            
            private global::System.Data.DataColumn columnTHP_ACC_UPDATE_FLAG;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSACTION_IMPORT_OPTIONSRowChangeEventHandler TRANSACTION_IMPORT_OPTIONSRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSACTION_IMPORT_OPTIONSRowChangeEventHandler TRANSACTION_IMPORT_OPTIONSRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSACTION_IMPORT_OPTIONSRowChangeEventHandler TRANSACTION_IMPORT_OPTIONSRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSACTION_IMPORT_OPTIONSRowChangeEventHandler TRANSACTION_IMPORT_OPTIONSRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSACTION_IMPORT_OPTIONSDataTable() {
                this.TableName = "TRANSACTION_IMPORT_OPTIONS";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                TRANSACTION_IMPORT_OPTIONSDataTable cln = ((TRANSACTION_IMPORT_OPTIONSDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new TRANSACTION_IMPORT_OPTIONSDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnTRANSACTION_IMPORT_OPTIONS_ID = base.Columns["TRANSACTION_IMPORT_OPTIONS_ID"];
                this.columnTRANSACTION_TYPE = base.Columns["TRANSACTION_TYPE"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnSTRUCTURE_FLAG = base.Columns["STRUCTURE_FLAG"];
                this.columnLEVEL_FLAG = base.Columns["LEVEL_FLAG"];
                this.columnTHP_CREATE_FLAG = base.Columns["THP_CREATE_FLAG"];
                this.columnTHP_UPDATE_FLAG = base.Columns["THP_UPDATE_FLAG"];
                this.columnTHP_ACC_UPDATE_FLAG = base.Columns["THP_ACC_UPDATE_FLAG"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnTRANSACTION_IMPORT_OPTIONS_ID = new global::System.Data.DataColumn("TRANSACTION_IMPORT_OPTIONS_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_IMPORT_OPTIONS_ID);
                this.columnTRANSACTION_TYPE = new global::System.Data.DataColumn("TRANSACTION_TYPE", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_TYPE);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnSTRUCTURE_FLAG = new global::System.Data.DataColumn("STRUCTURE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSTRUCTURE_FLAG);
                this.columnLEVEL_FLAG = new global::System.Data.DataColumn("LEVEL_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLEVEL_FLAG);
                this.columnTHP_CREATE_FLAG = new global::System.Data.DataColumn("THP_CREATE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_CREATE_FLAG);
                this.columnTHP_UPDATE_FLAG = new global::System.Data.DataColumn("THP_UPDATE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_UPDATE_FLAG);
                this.columnTHP_ACC_UPDATE_FLAG = new global::System.Data.DataColumn("THP_ACC_UPDATE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_ACC_UPDATE_FLAG);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnTRANSACTION_IMPORT_OPTIONS_ID}, true));
                this.columnTRANSACTION_IMPORT_OPTIONS_ID.AutoIncrement = true;
                this.columnTRANSACTION_IMPORT_OPTIONS_ID.AutoIncrementSeed = -1;
                this.columnTRANSACTION_IMPORT_OPTIONS_ID.AutoIncrementStep = -1;
                this.columnTRANSACTION_IMPORT_OPTIONS_ID.AllowDBNull = false;
                this.columnTRANSACTION_IMPORT_OPTIONS_ID.Unique = true;
                this.columnTRANSACTION_CODE.MaxLength = 4;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSACTION_IMPORT_OPTIONSRow NewTRANSACTION_IMPORT_OPTIONSRow() {
                return ((TRANSACTION_IMPORT_OPTIONSRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new TRANSACTION_IMPORT_OPTIONSRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(TRANSACTION_IMPORT_OPTIONSRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.TRANSACTION_IMPORT_OPTIONSRowChanged != null)) {
                    this.TRANSACTION_IMPORT_OPTIONSRowChanged(this, new TRANSACTION_IMPORT_OPTIONSRowChangeEvent(((TRANSACTION_IMPORT_OPTIONSRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.TRANSACTION_IMPORT_OPTIONSRowChanging != null)) {
                    this.TRANSACTION_IMPORT_OPTIONSRowChanging(this, new TRANSACTION_IMPORT_OPTIONSRowChangeEvent(((TRANSACTION_IMPORT_OPTIONSRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.TRANSACTION_IMPORT_OPTIONSRowDeleted != null)) {
                    this.TRANSACTION_IMPORT_OPTIONSRowDeleted(this, new TRANSACTION_IMPORT_OPTIONSRowChangeEvent(((TRANSACTION_IMPORT_OPTIONSRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.TRANSACTION_IMPORT_OPTIONSRowDeleting != null)) {
                    this.TRANSACTION_IMPORT_OPTIONSRowDeleting(this, new TRANSACTION_IMPORT_OPTIONSRowChangeEvent(((TRANSACTION_IMPORT_OPTIONSRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveTRANSACTION_IMPORT_OPTIONSRow(TRANSACTION_IMPORT_OPTIONSRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsImportOptions ds = new dsImportOptions();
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
                attribute2.FixedValue = "TRANSACTION_IMPORT_OPTIONSDataTable";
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
        public partial class TRANSACTION_IMPORT_OPTIONSRow : global::System.Data.DataRow {
            
            private TRANSACTION_IMPORT_OPTIONSDataTable tableTRANSACTION_IMPORT_OPTIONS;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal TRANSACTION_IMPORT_OPTIONSRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableTRANSACTION_IMPORT_OPTIONS = ((TRANSACTION_IMPORT_OPTIONSDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class TRANSACTION_IMPORT_OPTIONSRowChangeEvent : global::System.EventArgs {
            
            private TRANSACTION_IMPORT_OPTIONSRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSACTION_IMPORT_OPTIONSRowChangeEvent(TRANSACTION_IMPORT_OPTIONSRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSACTION_IMPORT_OPTIONSRow Row {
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
