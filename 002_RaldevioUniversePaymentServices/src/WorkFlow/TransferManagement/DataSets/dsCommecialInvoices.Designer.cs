#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCommecialInvoices")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCommecialInvoices : global::System.Data.DataSet {
        
        private COMMERC_INVOICESDataTable tableCOMMERC_INVOICES;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsCommecialInvoices() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public COMMERC_INVOICESDataTable COMMERC_INVOICES {
            get {
                return this.tableCOMMERC_INVOICES;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsCommecialInvoices cln = ((dsCommecialInvoices)(base.Clone()));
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
            this.tableCOMMERC_INVOICES = ((COMMERC_INVOICESDataTable)(base.Tables["COMMERC_INVOICES"]));
            if ((initTable == true)) {
                if ((this.tableCOMMERC_INVOICES != null)) {
                    this.tableCOMMERC_INVOICES.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsCommecialInvoices";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsCommecialInvoices.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableCOMMERC_INVOICES = new COMMERC_INVOICESDataTable();
            base.Tables.Add(this.tableCOMMERC_INVOICES);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsCommecialInvoices ds = new dsCommecialInvoices();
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
        public delegate void COMMERC_INVOICESRowChangeEventHandler(object sender, COMMERC_INVOICESRowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class COMMERC_INVOICESDataTable : global::System.Data.TypedTableBase<COMMERC_INVOICESRow> {

            
            private global::System.Data.DataColumn columnCOMMERC_INVOICES_ID;
            
            private global::System.Data.DataColumn columnINVOICE_TYPE_CODE;
            
            private global::System.Data.DataColumn columnEXP_REC_FLAG;
            
            private global::System.Data.DataColumn columnINTERNAL_CODE;
            
            private global::System.Data.DataColumn columnBENEFICIARY_REF;
            
            private global::System.Data.DataColumn columnEMISSION_DATE;
            
            private global::System.Data.DataColumn columnPAYMENT_AMOUNT;
            
            private global::System.Data.DataColumn columnINVOICE_AMOUNT;
            
            private global::System.Data.DataColumn columnJUSTIFICATION_FLAG;
            
            private global::System.Data.DataColumn columnACCEPTANCE_FLAG;
            
            private global::System.Data.DataColumn columnCOMMUNIC_BY;
            
            private global::System.Data.DataColumn columnSITE_NUMBER;
            
            private global::System.Data.DataColumn columnPAYMENT_CODE;
            
            private global::System.Data.DataColumn columnLINE_NB;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_INVOICESRowChangeEventHandler COMMERC_INVOICESRowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_INVOICESRowChangeEventHandler COMMERC_INVOICESRowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_INVOICESRowChangeEventHandler COMMERC_INVOICESRowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event COMMERC_INVOICESRowChangeEventHandler COMMERC_INVOICESRowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_INVOICESDataTable() {
                this.TableName = "COMMERC_INVOICES";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                COMMERC_INVOICESDataTable cln = ((COMMERC_INVOICESDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new COMMERC_INVOICESDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnCOMMERC_INVOICES_ID = base.Columns["COMMERC_INVOICES_ID"];
                this.columnINVOICE_TYPE_CODE = base.Columns["INVOICE_TYPE_CODE"];
                this.columnEXP_REC_FLAG = base.Columns["EXP_REC_FLAG"];
                this.columnINTERNAL_CODE = base.Columns["INTERNAL_CODE"];
                this.columnBENEFICIARY_REF = base.Columns["BENEFICIARY_REF"];
                this.columnEMISSION_DATE = base.Columns["EMISSION_DATE"];
                this.columnPAYMENT_AMOUNT = base.Columns["PAYMENT_AMOUNT"];
                this.columnINVOICE_AMOUNT = base.Columns["INVOICE_AMOUNT"];
                this.columnJUSTIFICATION_FLAG = base.Columns["JUSTIFICATION_FLAG"];
                this.columnACCEPTANCE_FLAG = base.Columns["ACCEPTANCE_FLAG"];
                this.columnCOMMUNIC_BY = base.Columns["COMMUNIC_BY"];
                this.columnSITE_NUMBER = base.Columns["SITE_NUMBER"];
                this.columnPAYMENT_CODE = base.Columns["PAYMENT_CODE"];
                this.columnLINE_NB = base.Columns["LINE_NB"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnCOMMERC_INVOICES_ID = new global::System.Data.DataColumn("COMMERC_INVOICES_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOMMERC_INVOICES_ID);
                this.columnINVOICE_TYPE_CODE = new global::System.Data.DataColumn("INVOICE_TYPE_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE_TYPE_CODE);
                this.columnEXP_REC_FLAG = new global::System.Data.DataColumn("EXP_REC_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEXP_REC_FLAG);
                this.columnINTERNAL_CODE = new global::System.Data.DataColumn("INTERNAL_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINTERNAL_CODE);
                this.columnBENEFICIARY_REF = new global::System.Data.DataColumn("BENEFICIARY_REF", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_REF);
                this.columnEMISSION_DATE = new global::System.Data.DataColumn("EMISSION_DATE", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEMISSION_DATE);
                this.columnPAYMENT_AMOUNT = new global::System.Data.DataColumn("PAYMENT_AMOUNT", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_AMOUNT);
                this.columnINVOICE_AMOUNT = new global::System.Data.DataColumn("INVOICE_AMOUNT", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnINVOICE_AMOUNT);
                this.columnJUSTIFICATION_FLAG = new global::System.Data.DataColumn("JUSTIFICATION_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJUSTIFICATION_FLAG);
                this.columnACCEPTANCE_FLAG = new global::System.Data.DataColumn("ACCEPTANCE_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACCEPTANCE_FLAG);
                this.columnCOMMUNIC_BY = new global::System.Data.DataColumn("COMMUNIC_BY", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOMMUNIC_BY);
                this.columnSITE_NUMBER = new global::System.Data.DataColumn("SITE_NUMBER", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSITE_NUMBER);
                this.columnPAYMENT_CODE = new global::System.Data.DataColumn("PAYMENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPAYMENT_CODE);
                this.columnLINE_NB = new global::System.Data.DataColumn("LINE_NB", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLINE_NB);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnCOMMERC_INVOICES_ID}, true));
                this.columnCOMMERC_INVOICES_ID.AutoIncrement = true;
                this.columnCOMMERC_INVOICES_ID.AutoIncrementSeed = -1;
                this.columnCOMMERC_INVOICES_ID.AutoIncrementStep = -1;
                this.columnCOMMERC_INVOICES_ID.AllowDBNull = false;
                this.columnCOMMERC_INVOICES_ID.Unique = true;
                this.columnPAYMENT_CODE.MaxLength = 13;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_INVOICESRow NewCOMMERC_INVOICESRow() {
                return ((COMMERC_INVOICESRow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new COMMERC_INVOICESRow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(COMMERC_INVOICESRow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.COMMERC_INVOICESRowChanged != null)) {
                    this.COMMERC_INVOICESRowChanged(this, new COMMERC_INVOICESRowChangeEvent(((COMMERC_INVOICESRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.COMMERC_INVOICESRowChanging != null)) {
                    this.COMMERC_INVOICESRowChanging(this, new COMMERC_INVOICESRowChangeEvent(((COMMERC_INVOICESRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.COMMERC_INVOICESRowDeleted != null)) {
                    this.COMMERC_INVOICESRowDeleted(this, new COMMERC_INVOICESRowChangeEvent(((COMMERC_INVOICESRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.COMMERC_INVOICESRowDeleting != null)) {
                    this.COMMERC_INVOICESRowDeleting(this, new COMMERC_INVOICESRowChangeEvent(((COMMERC_INVOICESRow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveCOMMERC_INVOICESRow(COMMERC_INVOICESRow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsCommecialInvoices ds = new dsCommecialInvoices();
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
                attribute2.FixedValue = "COMMERC_INVOICESDataTable";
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
        public partial class COMMERC_INVOICESRow : global::System.Data.DataRow {
            
            private COMMERC_INVOICESDataTable tableCOMMERC_INVOICES;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal COMMERC_INVOICESRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableCOMMERC_INVOICES = ((COMMERC_INVOICESDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class COMMERC_INVOICESRowChangeEvent : global::System.EventArgs {
            
            private COMMERC_INVOICESRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_INVOICESRowChangeEvent(COMMERC_INVOICESRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public COMMERC_INVOICESRow Row {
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
