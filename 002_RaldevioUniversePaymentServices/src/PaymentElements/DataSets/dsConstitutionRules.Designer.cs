#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.PaymentElements.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsConstitutionRules")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsConstitutionRules : global::System.Data.DataSet {
        
        private GRP_RULES_TRANSFERDataTable tableGRP_RULES_TRANSFER;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsConstitutionRules() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public GRP_RULES_TRANSFERDataTable GRP_RULES_TRANSFER {
            get {
                return this.tableGRP_RULES_TRANSFER;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsConstitutionRules cln = ((dsConstitutionRules)(base.Clone()));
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
            this.tableGRP_RULES_TRANSFER = ((GRP_RULES_TRANSFERDataTable)(base.Tables["GRP_RULES_TRANSFER"]));
            if ((initTable == true)) {
                if ((this.tableGRP_RULES_TRANSFER != null)) {
                    this.tableGRP_RULES_TRANSFER.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsConstitutionRules";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsConstitutionRules.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableGRP_RULES_TRANSFER = new GRP_RULES_TRANSFERDataTable();
            base.Tables.Add(this.tableGRP_RULES_TRANSFER);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsConstitutionRules ds = new dsConstitutionRules();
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
        public delegate void GRP_RULES_TRANSFERRowChangeEventHandler(object sender, GRP_RULES_TRANSFERRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class GRP_RULES_TRANSFERDataTable : global::System.Data.TypedTableBase<GRP_RULES_TRANSFERRow> {

            
            private global::System.Data.DataColumn columnGRP_RULES_TRANSFER_ID;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnCMP_CODE;
            
            private global::System.Data.DataColumn columnDESCRIPTION;
            
            private global::System.Data.DataColumn columnDESCRIPTION2;
            
            private global::System.Data.DataColumn columnMAX_LIGNES;
            
            private global::System.Data.DataColumn columnFLAG_MONO_CUR;
            
            private global::System.Data.DataColumn columnFLAG_MONO_DATE;
            
            private global::System.Data.DataColumn columnFLAG_ALERTE;
            
            private global::System.Data.DataColumn columnMODE_DEBIT;
            
            private global::System.Data.DataColumn columnFLAG_MULTI_LIG;
            
            private global::System.Data.DataColumn columnEXP_TRANSF_TYPE;
            
            private global::System.Data.DataColumn columnEXP_TRANSF_VALUE;
            
            private global::System.Data.DataColumn columnEXP_TRANSF_ACTION;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event GRP_RULES_TRANSFERRowChangeEventHandler GRP_RULES_TRANSFERRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event GRP_RULES_TRANSFERRowChangeEventHandler GRP_RULES_TRANSFERRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event GRP_RULES_TRANSFERRowChangeEventHandler GRP_RULES_TRANSFERRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event GRP_RULES_TRANSFERRowChangeEventHandler GRP_RULES_TRANSFERRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public GRP_RULES_TRANSFERDataTable() {
                this.TableName = "GRP_RULES_TRANSFER";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                GRP_RULES_TRANSFERDataTable cln = ((GRP_RULES_TRANSFERDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new GRP_RULES_TRANSFERDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnGRP_RULES_TRANSFER_ID = base.Columns["GRP_RULES_TRANSFER_ID"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnCMP_CODE = base.Columns["CMP_CODE"];
                this.columnDESCRIPTION = base.Columns["DESCRIPTION"];
                this.columnDESCRIPTION2 = base.Columns["DESCRIPTION2"];
                this.columnMAX_LIGNES = base.Columns["MAX_LIGNES"];
                this.columnFLAG_MONO_CUR = base.Columns["FLAG_MONO_CUR"];
                this.columnFLAG_MONO_DATE = base.Columns["FLAG_MONO_DATE"];
                this.columnFLAG_ALERTE = base.Columns["FLAG_ALERTE"];
                this.columnMODE_DEBIT = base.Columns["MODE_DEBIT"];
                this.columnFLAG_MULTI_LIG = base.Columns["FLAG_MULTI_LIG"];
                this.columnEXP_TRANSF_TYPE = base.Columns["EXP_TRANSF_TYPE"];
                this.columnEXP_TRANSF_VALUE = base.Columns["EXP_TRANSF_VALUE"];
                this.columnEXP_TRANSF_ACTION = base.Columns["EXP_TRANSF_ACTION"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnGRP_RULES_TRANSFER_ID = new global::System.Data.DataColumn("GRP_RULES_TRANSFER_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGRP_RULES_TRANSFER_ID);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_CODE);
                this.columnDESCRIPTION = new global::System.Data.DataColumn("DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION);
                this.columnDESCRIPTION2 = new global::System.Data.DataColumn("DESCRIPTION2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION2);
                this.columnMAX_LIGNES = new global::System.Data.DataColumn("MAX_LIGNES", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMAX_LIGNES);
                this.columnFLAG_MONO_CUR = new global::System.Data.DataColumn("FLAG_MONO_CUR", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFLAG_MONO_CUR);
                this.columnFLAG_MONO_DATE = new global::System.Data.DataColumn("FLAG_MONO_DATE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFLAG_MONO_DATE);
                this.columnFLAG_ALERTE = new global::System.Data.DataColumn("FLAG_ALERTE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFLAG_ALERTE);
                this.columnMODE_DEBIT = new global::System.Data.DataColumn("MODE_DEBIT", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMODE_DEBIT);
                this.columnFLAG_MULTI_LIG = new global::System.Data.DataColumn("FLAG_MULTI_LIG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFLAG_MULTI_LIG);
                this.columnEXP_TRANSF_TYPE = new global::System.Data.DataColumn("EXP_TRANSF_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXP_TRANSF_TYPE);
                this.columnEXP_TRANSF_VALUE = new global::System.Data.DataColumn("EXP_TRANSF_VALUE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXP_TRANSF_VALUE);
                this.columnEXP_TRANSF_ACTION = new global::System.Data.DataColumn("EXP_TRANSF_ACTION", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXP_TRANSF_ACTION);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnGRP_RULES_TRANSFER_ID}, true));
                this.columnGRP_RULES_TRANSFER_ID.AutoIncrement = true;
                this.columnGRP_RULES_TRANSFER_ID.AutoIncrementSeed = -1;
                this.columnGRP_RULES_TRANSFER_ID.AutoIncrementStep = -1;
                this.columnGRP_RULES_TRANSFER_ID.AllowDBNull = false;
                this.columnGRP_RULES_TRANSFER_ID.Unique = true;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnCMP_CODE.MaxLength = 8;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public GRP_RULES_TRANSFERRow NewGRP_RULES_TRANSFERRow() {
                return ((GRP_RULES_TRANSFERRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new GRP_RULES_TRANSFERRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(GRP_RULES_TRANSFERRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.GRP_RULES_TRANSFERRowChanged != null)) {
                    this.GRP_RULES_TRANSFERRowChanged(this, new GRP_RULES_TRANSFERRowChangeEvent(((GRP_RULES_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.GRP_RULES_TRANSFERRowChanging != null)) {
                    this.GRP_RULES_TRANSFERRowChanging(this, new GRP_RULES_TRANSFERRowChangeEvent(((GRP_RULES_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.GRP_RULES_TRANSFERRowDeleted != null)) {
                    this.GRP_RULES_TRANSFERRowDeleted(this, new GRP_RULES_TRANSFERRowChangeEvent(((GRP_RULES_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.GRP_RULES_TRANSFERRowDeleting != null)) {
                    this.GRP_RULES_TRANSFERRowDeleting(this, new GRP_RULES_TRANSFERRowChangeEvent(((GRP_RULES_TRANSFERRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveGRP_RULES_TRANSFERRow(GRP_RULES_TRANSFERRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsConstitutionRules ds = new dsConstitutionRules();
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
                attribute2.FixedValue = "GRP_RULES_TRANSFERDataTable";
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
        public partial class GRP_RULES_TRANSFERRow : global::System.Data.DataRow {
            
            private GRP_RULES_TRANSFERDataTable tableGRP_RULES_TRANSFER;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal GRP_RULES_TRANSFERRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableGRP_RULES_TRANSFER = ((GRP_RULES_TRANSFERDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class GRP_RULES_TRANSFERRowChangeEvent : global::System.EventArgs {
            
            private GRP_RULES_TRANSFERRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public GRP_RULES_TRANSFERRowChangeEvent(GRP_RULES_TRANSFERRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public GRP_RULES_TRANSFERRow Row {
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
