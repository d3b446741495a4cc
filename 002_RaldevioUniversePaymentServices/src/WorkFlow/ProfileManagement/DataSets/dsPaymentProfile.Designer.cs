#pragma warning disable 1591

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement.DataSets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsPaymentProfile")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsPaymentProfile : global::System.Data.DataSet {
        
        private TRANSFER_PROFILEDataTable tableTRANSFER_PROFILE;

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public dsPaymentProfile() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public TRANSFER_PROFILEDataTable TRANSFER_PROFILE {
            get {
                return this.tableTRANSFER_PROFILE;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            dsPaymentProfile cln = ((dsPaymentProfile)(base.Clone()));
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
            this.tableTRANSFER_PROFILE = ((TRANSFER_PROFILEDataTable)(base.Tables["TRANSFER_PROFILE"]));
            if ((initTable == true)) {
                if ((this.tableTRANSFER_PROFILE != null)) {
                    this.tableTRANSFER_PROFILE.InitVars();
                }
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        private void InitClass() {
            this.DataSetName = "dsPaymentProfile";
            this.Prefix = "";
            this.Namespace = "http://tempuri.org/dsPaymentProfile.xsd";
            this.EnforceConstraints = true;
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            this.tableTRANSFER_PROFILE = new TRANSFER_PROFILEDataTable();
            base.Tables.Add(this.tableTRANSFER_PROFILE);
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            dsPaymentProfile ds = new dsPaymentProfile();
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
        public delegate void TRANSFER_PROFILERowChangeEventHandler(object sender, TRANSFER_PROFILERowChangeEvent e);

        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class TRANSFER_PROFILEDataTable : global::System.Data.TypedTableBase<TRANSFER_PROFILERow> {

            
            private global::System.Data.DataColumn columnTRANSFER_PROFILE_ID;
            
            private global::System.Data.DataColumn columnTRANSACTION_CODE;
            
            private global::System.Data.DataColumn columnCOUNTRY_CODE;
            
            private global::System.Data.DataColumn columnBRANCH_CODE;
            
            private global::System.Data.DataColumn columnCMP_CODE;
            
            private global::System.Data.DataColumn columnACC_CODE;
            
            private global::System.Data.DataColumn columnACC_BAN_ID;
            
            private global::System.Data.DataColumn columnBEN_CASH_CMP;
            
            private global::System.Data.DataColumn columnCASH_CMP;
            
            private global::System.Data.DataColumn columnCASH_ACC;
            
            private global::System.Data.DataColumn columnCASH_ACC_BAN_ID;
            
            private global::System.Data.DataColumn columnBENEFICIARY_CLIENT;
            
            private global::System.Data.DataColumn columnCLIENT_CODE;
            
            private global::System.Data.DataColumn columnCLIENT_BANK_CUR;
            
            private global::System.Data.DataColumn columnTHP_BAN_ID;
            
            private global::System.Data.DataColumn columnADJUST_FLAG;
            
            private global::System.Data.DataColumn columnFORMAT_TYPE;
            
            private global::System.Data.DataColumn columnADDITIONAL_FORMAT;
            
            private global::System.Data.DataColumn columnCORRESPONDENCE;
            
            private global::System.Data.DataColumn columnDESCRIPTION;
            
            private global::System.Data.DataColumn columnDESCRIPTION2;
            
            private global::System.Data.DataColumn columnPROTOCOL_TYPE;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSFER_PROFILERowChangeEventHandler TRANSFER_PROFILERowChanging;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSFER_PROFILERowChangeEventHandler TRANSFER_PROFILERowChanged;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSFER_PROFILERowChangeEventHandler TRANSFER_PROFILERowDeleting;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public event TRANSFER_PROFILERowChangeEventHandler TRANSFER_PROFILERowDeleted;

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSFER_PROFILEDataTable() {
                this.TableName = "TRANSFER_PROFILE";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                TRANSFER_PROFILEDataTable cln = ((TRANSFER_PROFILEDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new TRANSFER_PROFILEDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal void InitVars() {
                this.columnTRANSFER_PROFILE_ID = base.Columns["TRANSFER_PROFILE_ID"];
                this.columnTRANSACTION_CODE = base.Columns["TRANSACTION_CODE"];
                this.columnCOUNTRY_CODE = base.Columns["COUNTRY_CODE"];
                this.columnBRANCH_CODE = base.Columns["BRANCH_CODE"];
                this.columnCMP_CODE = base.Columns["CMP_CODE"];
                this.columnACC_CODE = base.Columns["ACC_CODE"];
                this.columnACC_BAN_ID = base.Columns["ACC_BAN_ID"];
                this.columnBEN_CASH_CMP = base.Columns["BEN_CASH_CMP"];
                this.columnCASH_CMP = base.Columns["CASH_CMP"];
                this.columnCASH_ACC = base.Columns["CASH_ACC"];
                this.columnCASH_ACC_BAN_ID = base.Columns["CASH_ACC_BAN_ID"];
                this.columnBENEFICIARY_CLIENT = base.Columns["BENEFICIARY_CLIENT"];
                this.columnCLIENT_CODE = base.Columns["CLIENT_CODE"];
                this.columnCLIENT_BANK_CUR = base.Columns["CLIENT_BANK_CUR"];
                this.columnTHP_BAN_ID = base.Columns["THP_BAN_ID"];
                this.columnADJUST_FLAG = base.Columns["ADJUST_FLAG"];
                this.columnFORMAT_TYPE = base.Columns["FORMAT_TYPE"];
                this.columnADDITIONAL_FORMAT = base.Columns["ADDITIONAL_FORMAT"];
                this.columnCORRESPONDENCE = base.Columns["CORRESPONDENCE"];
                this.columnDESCRIPTION = base.Columns["DESCRIPTION"];
                this.columnDESCRIPTION2 = base.Columns["DESCRIPTION2"];
                this.columnPROTOCOL_TYPE = base.Columns["PROTOCOL_TYPE"];
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            private void InitClass() {
                this.columnTRANSFER_PROFILE_ID = new global::System.Data.DataColumn("TRANSFER_PROFILE_ID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSFER_PROFILE_ID);
                this.columnTRANSACTION_CODE = new global::System.Data.DataColumn("TRANSACTION_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTRANSACTION_CODE);
                this.columnCOUNTRY_CODE = new global::System.Data.DataColumn("COUNTRY_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCOUNTRY_CODE);
                this.columnBRANCH_CODE = new global::System.Data.DataColumn("BRANCH_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBRANCH_CODE);
                this.columnCMP_CODE = new global::System.Data.DataColumn("CMP_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCMP_CODE);
                this.columnACC_CODE = new global::System.Data.DataColumn("ACC_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACC_CODE);
                this.columnACC_BAN_ID = new global::System.Data.DataColumn("ACC_BAN_ID", typeof(long), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnACC_BAN_ID);
                this.columnBEN_CASH_CMP = new global::System.Data.DataColumn("BEN_CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBEN_CASH_CMP);
                this.columnCASH_CMP = new global::System.Data.DataColumn("CASH_CMP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_CMP);
                this.columnCASH_ACC = new global::System.Data.DataColumn("CASH_ACC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_ACC);
                this.columnCASH_ACC_BAN_ID = new global::System.Data.DataColumn("CASH_ACC_BAN_ID", typeof(long), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCASH_ACC_BAN_ID);
                this.columnBENEFICIARY_CLIENT = new global::System.Data.DataColumn("BENEFICIARY_CLIENT", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBENEFICIARY_CLIENT);
                this.columnCLIENT_CODE = new global::System.Data.DataColumn("CLIENT_CODE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_CODE);
                this.columnCLIENT_BANK_CUR = new global::System.Data.DataColumn("CLIENT_BANK_CUR", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCLIENT_BANK_CUR);
                this.columnTHP_BAN_ID = new global::System.Data.DataColumn("THP_BAN_ID", typeof(long), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTHP_BAN_ID);
                this.columnADJUST_FLAG = new global::System.Data.DataColumn("ADJUST_FLAG", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADJUST_FLAG);
                this.columnFORMAT_TYPE = new global::System.Data.DataColumn("FORMAT_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFORMAT_TYPE);
                this.columnADDITIONAL_FORMAT = new global::System.Data.DataColumn("ADDITIONAL_FORMAT", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnADDITIONAL_FORMAT);
                this.columnCORRESPONDENCE = new global::System.Data.DataColumn("CORRESPONDENCE", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCORRESPONDENCE);
                this.columnDESCRIPTION = new global::System.Data.DataColumn("DESCRIPTION", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION);
                this.columnDESCRIPTION2 = new global::System.Data.DataColumn("DESCRIPTION2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDESCRIPTION2);
                this.columnPROTOCOL_TYPE = new global::System.Data.DataColumn("PROTOCOL_TYPE", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPROTOCOL_TYPE);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnTRANSFER_PROFILE_ID}, true));
                this.columnTRANSFER_PROFILE_ID.AutoIncrement = true;
                this.columnTRANSFER_PROFILE_ID.AutoIncrementSeed = -1;
                this.columnTRANSFER_PROFILE_ID.AutoIncrementStep = -1;
                this.columnTRANSFER_PROFILE_ID.AllowDBNull = false;
                this.columnTRANSFER_PROFILE_ID.Unique = true;
                this.columnTRANSACTION_CODE.MaxLength = 4;
                this.columnCOUNTRY_CODE.MaxLength = 3;
                this.columnBRANCH_CODE.MaxLength = 8;
                this.columnCMP_CODE.MaxLength = 8;
                this.columnACC_CODE.MaxLength = 10;
                this.columnBEN_CASH_CMP.MaxLength = 8;
                this.columnCASH_CMP.MaxLength = 8;
                this.columnCASH_ACC.MaxLength = 10;
                this.columnBENEFICIARY_CLIENT.MaxLength = 10;
                this.columnCLIENT_CODE.MaxLength = 10;
                this.columnCLIENT_BANK_CUR.MaxLength = 3;
                this.columnCORRESPONDENCE.MaxLength = 30;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSFER_PROFILERow NewTRANSFER_PROFILERow() {
                return ((TRANSFER_PROFILERow)(this.NewRow()));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new TRANSFER_PROFILERow(builder);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(TRANSFER_PROFILERow);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.TRANSFER_PROFILERowChanged != null)) {
                    this.TRANSFER_PROFILERowChanged(this, new TRANSFER_PROFILERowChangeEvent(((TRANSFER_PROFILERow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.TRANSFER_PROFILERowChanging != null)) {
                    this.TRANSFER_PROFILERowChanging(this, new TRANSFER_PROFILERowChangeEvent(((TRANSFER_PROFILERow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.TRANSFER_PROFILERowDeleted != null)) {
                    this.TRANSFER_PROFILERowDeleted(this, new TRANSFER_PROFILERowChangeEvent(((TRANSFER_PROFILERow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.TRANSFER_PROFILERowDeleting != null)) {
                    this.TRANSFER_PROFILERowDeleting(this, new TRANSFER_PROFILERowChangeEvent(((TRANSFER_PROFILERow)(e.Row)), e.Action));
                }
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public void RemoveTRANSFER_PROFILERow(TRANSFER_PROFILERow row) {
                this.Rows.Remove(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedTableSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
                global::System.Xml.Schema.XmlSchemaComplexType type = new global::System.Xml.Schema.XmlSchemaComplexType();
                global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
                dsPaymentProfile ds = new dsPaymentProfile();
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
                attribute2.FixedValue = "TRANSFER_PROFILEDataTable";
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
        public partial class TRANSFER_PROFILERow : global::System.Data.DataRow {
            
            private TRANSFER_PROFILEDataTable tableTRANSFER_PROFILE;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            internal TRANSFER_PROFILERow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableTRANSFER_PROFILE = ((TRANSFER_PROFILEDataTable)(this.Table));
            }
        }

        /// <summary>
        ///Row event argument class
        ///</summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public class TRANSFER_PROFILERowChangeEvent : global::System.EventArgs {
            
            private TRANSFER_PROFILERow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSFER_PROFILERowChangeEvent(TRANSFER_PROFILERow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
            public TRANSFER_PROFILERow Row {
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
