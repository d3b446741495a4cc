#pragma warning disable 1591

namespace Sage.Eb.SolviVan.MTiersSoap {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="MElementConfigs", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities", ItemName="MElementConfig")]
    public class MElementConfigs : System.Collections.Generic.List<MElementConfig> {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MElementConfig", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MElementConfig : MElementConfigRoot {
        
        [System.Runtime.Serialization.OptionalField()]
        private MLigneParc LigneParcField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MLigneParc LigneParc {
            get {
                return this.LigneParcField;
            }
            set {
                if ((object.ReferenceEquals(this.LigneParcField, value) != true)) {
                    this.LigneParcField = value;
                    this.RaisePropertyChanged("LigneParc");
                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="_BaseTiers", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLigneParc))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiers))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAdresseRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAdresse))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MInterlocuteurRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MInterlocuteur))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MCompetence))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MInterlocuteurRole))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MRole))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MCertification))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTypeCertification))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTypePartenariat))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MIban))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAgrement))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersTranscoRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersTransco))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MPosteActive))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MNumeroSerie))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MJournalRefRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MJournalRef))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MCodeIndice))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MCustomer))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MContact))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MOption))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MSubOption))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MElementConfigRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MElementConfig))]
    public class _BaseTiers : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string SiIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.DateTime DateModificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool IsDeletedField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> DSCIDField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> ContextNotificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<int> LastUpdateSourceField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> LastUpdateField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> CRMLastUpdateField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> CreateDateField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CRMGuidField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SiId {
            get {
                return this.SiIdField;
            }
            set {
                if ((object.ReferenceEquals(this.SiIdField, value) != true)) {
                    this.SiIdField = value;
                    this.RaisePropertyChanged("SiId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public long PivotId {
            get {
                return this.PivotIdField;
            }
            set {
                if ((this.PivotIdField.Equals(value) != true)) {
                    this.PivotIdField = value;
                    this.RaisePropertyChanged("PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.DateTime DateModification {
            get {
                return this.DateModificationField;
            }
            set {
                if ((this.DateModificationField.Equals(value) != true)) {
                    this.DateModificationField = value;
                    this.RaisePropertyChanged("DateModification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public bool IsDeleted {
            get {
                return this.IsDeletedField;
            }
            set {
                if ((this.IsDeletedField.Equals(value) != true)) {
                    this.IsDeletedField = value;
                    this.RaisePropertyChanged("IsDeleted");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Nullable<long> DSCID {
            get {
                return this.DSCIDField;
            }
            set {
                if ((this.DSCIDField.Equals(value) != true)) {
                    this.DSCIDField = value;
                    this.RaisePropertyChanged("DSCID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Nullable<long> ContextNotification {
            get {
                return this.ContextNotificationField;
            }
            set {
                if ((this.ContextNotificationField.Equals(value) != true)) {
                    this.ContextNotificationField = value;
                    this.RaisePropertyChanged("ContextNotification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public System.Nullable<int> LastUpdateSource {
            get {
                return this.LastUpdateSourceField;
            }
            set {
                if ((this.LastUpdateSourceField.Equals(value) != true)) {
                    this.LastUpdateSourceField = value;
                    this.RaisePropertyChanged("LastUpdateSource");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public System.Nullable<System.DateTime> LastUpdate {
            get {
                return this.LastUpdateField;
            }
            set {
                if ((this.LastUpdateField.Equals(value) != true)) {
                    this.LastUpdateField = value;
                    this.RaisePropertyChanged("LastUpdate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<System.DateTime> CRMLastUpdate {
            get {
                return this.CRMLastUpdateField;
            }
            set {
                if ((this.CRMLastUpdateField.Equals(value) != true)) {
                    this.CRMLastUpdateField = value;
                    this.RaisePropertyChanged("CRMLastUpdate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public System.Nullable<System.DateTime> CreateDate {
            get {
                return this.CreateDateField;
            }
            set {
                if ((this.CreateDateField.Equals(value) != true)) {
                    this.CreateDateField = value;
                    this.RaisePropertyChanged("CreateDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public string CRMGuid {
            get {
                return this.CRMGuidField;
            }
            set {
                if ((object.ReferenceEquals(this.CRMGuidField, value) != true)) {
                    this.CRMGuidField = value;
                    this.RaisePropertyChanged("CRMGuid");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLigneParc", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MLigneParc : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private ParcHeader HeaderField;
        
        [System.Runtime.Serialization.OptionalField()]
        private ParcService ServiceField;
        
        [System.Runtime.Serialization.OptionalField()]
        private ParcEquipement EquipementField;
        
        [System.Runtime.Serialization.OptionalField()]
        private ParcLifeTime CycleDeVieField;
        
        [System.Runtime.Serialization.OptionalField()]
        private ParcFinance FinanceField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MElementConfigs ElementConfigsField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MConnexion ConnexionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MLignesParcs LigneParcEnfantsField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> RisqueResiliationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> DateScoringField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> DateDesactivationPrevueField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ParcHeader Header {
            get {
                return this.HeaderField;
            }
            set {
                if ((object.ReferenceEquals(this.HeaderField, value) != true)) {
                    this.HeaderField = value;
                    this.RaisePropertyChanged("Header");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ParcService Service {
            get {
                return this.ServiceField;
            }
            set {
                if ((object.ReferenceEquals(this.ServiceField, value) != true)) {
                    this.ServiceField = value;
                    this.RaisePropertyChanged("Service");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public ParcEquipement Equipement {
            get {
                return this.EquipementField;
            }
            set {
                if ((object.ReferenceEquals(this.EquipementField, value) != true)) {
                    this.EquipementField = value;
                    this.RaisePropertyChanged("Equipement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public ParcLifeTime CycleDeVie {
            get {
                return this.CycleDeVieField;
            }
            set {
                if ((object.ReferenceEquals(this.CycleDeVieField, value) != true)) {
                    this.CycleDeVieField = value;
                    this.RaisePropertyChanged("CycleDeVie");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public ParcFinance Finance {
            get {
                return this.FinanceField;
            }
            set {
                if ((object.ReferenceEquals(this.FinanceField, value) != true)) {
                    this.FinanceField = value;
                    this.RaisePropertyChanged("Finance");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MElementConfigs ElementConfigs {
            get {
                return this.ElementConfigsField;
            }
            set {
                if ((object.ReferenceEquals(this.ElementConfigsField, value) != true)) {
                    this.ElementConfigsField = value;
                    this.RaisePropertyChanged("ElementConfigs");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public MConnexion Connexion {
            get {
                return this.ConnexionField;
            }
            set {
                if ((object.ReferenceEquals(this.ConnexionField, value) != true)) {
                    this.ConnexionField = value;
                    this.RaisePropertyChanged("Connexion");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public MLignesParcs LigneParcEnfants {
            get {
                return this.LigneParcEnfantsField;
            }
            set {
                if ((object.ReferenceEquals(this.LigneParcEnfantsField, value) != true)) {
                    this.LigneParcEnfantsField = value;
                    this.RaisePropertyChanged("LigneParcEnfants");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<bool> RisqueResiliation {
            get {
                return this.RisqueResiliationField;
            }
            set {
                if ((this.RisqueResiliationField.Equals(value) != true)) {
                    this.RisqueResiliationField = value;
                    this.RaisePropertyChanged("RisqueResiliation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public System.Nullable<System.DateTime> DateScoring {
            get {
                return this.DateScoringField;
            }
            set {
                if ((this.DateScoringField.Equals(value) != true)) {
                    this.DateScoringField = value;
                    this.RaisePropertyChanged("DateScoring");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public System.Nullable<System.DateTime> DateDesactivationPrevue {
            get {
                return this.DateDesactivationPrevueField;
            }
            set {
                if ((this.DateDesactivationPrevueField.Equals(value) != true)) {
                    this.DateDesactivationPrevueField = value;
                    this.RaisePropertyChanged("DateDesactivationPrevue");
                }
            }
        }
    }
}

#pragma warning restore 1591
