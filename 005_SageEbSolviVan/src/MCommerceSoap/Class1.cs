namespace Sage.Eb.SolviVan.MCommerceSoap
{
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiers", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MTiers : MTiersRoot {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MAdresses AdressesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteur InterlocuteurPrincipalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteurs InterlocuteursField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MIbans IbansField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MParc ParcField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MAgrements AgrementsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiersTranscos TiersTranscoesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers[] TiersEnfantMMField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers[] TiersEnfantFilialeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers TiersParentMMField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers TiersParentFilialeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> EncoursAccordeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> EncoursUtiliseField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersCibleField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UrlMandatSepaSigneField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AutreNumeroTelField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> ChoixFactureElectroniqueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> ContactFacture_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteur ContactFactureField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> TiersPartenaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private CategorieClient CategorieClientField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MPNPartenaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private SanctionPolicy SanctionPolicyField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> SanctionPolicyDateFinAccordField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private DueDiligence DueDiligenceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DueDiligenceDateFinAdhesionField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MAdresses Adresses {
            get {
                return this.AdressesField;
            }
            set {
                if ((object.ReferenceEquals(this.AdressesField, value) != true)) {
                    this.AdressesField = value;
                    this.RaisePropertyChanged("Adresses");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MInterlocuteur InterlocuteurPrincipal {
            get {
                return this.InterlocuteurPrincipalField;
            }
            set {
                if ((object.ReferenceEquals(this.InterlocuteurPrincipalField, value) != true)) {
                    this.InterlocuteurPrincipalField = value;
                    this.RaisePropertyChanged("InterlocuteurPrincipal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MInterlocuteurs Interlocuteurs {
            get {
                return this.InterlocuteursField;
            }
            set {
                if ((object.ReferenceEquals(this.InterlocuteursField, value) != true)) {
                    this.InterlocuteursField = value;
                    this.RaisePropertyChanged("Interlocuteurs");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public MIbans Ibans {
            get {
                return this.IbansField;
            }
            set {
                if ((object.ReferenceEquals(this.IbansField, value) != true)) {
                    this.IbansField = value;
                    this.RaisePropertyChanged("Ibans");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public MParc Parc {
            get {
                return this.ParcField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcField, value) != true)) {
                    this.ParcField = value;
                    this.RaisePropertyChanged("Parc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MAgrements Agrements {
            get {
                return this.AgrementsField;
            }
            set {
                if ((object.ReferenceEquals(this.AgrementsField, value) != true)) {
                    this.AgrementsField = value;
                    this.RaisePropertyChanged("Agrements");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public MTiersTranscos TiersTranscoes {
            get {
                return this.TiersTranscoesField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersTranscoesField, value) != true)) {
                    this.TiersTranscoesField = value;
                    this.RaisePropertyChanged("TiersTranscoes");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public MTiers[] TiersEnfantMM {
            get {
                return this.TiersEnfantMMField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersEnfantMMField, value) != true)) {
                    this.TiersEnfantMMField = value;
                    this.RaisePropertyChanged("TiersEnfantMM");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public MTiers[] TiersEnfantFiliale {
            get {
                return this.TiersEnfantFilialeField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersEnfantFilialeField, value) != true)) {
                    this.TiersEnfantFilialeField = value;
                    this.RaisePropertyChanged("TiersEnfantFiliale");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public MTiers TiersParentMM {
            get {
                return this.TiersParentMMField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersParentMMField, value) != true)) {
                    this.TiersParentMMField = value;
                    this.RaisePropertyChanged("TiersParentMM");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public MTiers TiersParentFiliale {
            get {
                return this.TiersParentFilialeField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersParentFilialeField, value) != true)) {
                    this.TiersParentFilialeField = value;
                    this.RaisePropertyChanged("TiersParentFiliale");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public System.Nullable<double> EncoursAccorde {
            get {
                return this.EncoursAccordeField;
            }
            set {
                if ((this.EncoursAccordeField.Equals(value) != true)) {
                    this.EncoursAccordeField = value;
                    this.RaisePropertyChanged("EncoursAccorde");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public System.Nullable<double> EncoursUtilise {
            get {
                return this.EncoursUtiliseField;
            }
            set {
                if ((this.EncoursUtiliseField.Equals(value) != true)) {
                    this.EncoursUtiliseField = value;
                    this.RaisePropertyChanged("EncoursUtilise");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=13)]
        public string CodeTiersCible {
            get {
                return this.CodeTiersCibleField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersCibleField, value) != true)) {
                    this.CodeTiersCibleField = value;
                    this.RaisePropertyChanged("CodeTiersCible");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=14)]
        public string UrlMandatSepaSigne {
            get {
                return this.UrlMandatSepaSigneField;
            }
            set {
                if ((object.ReferenceEquals(this.UrlMandatSepaSigneField, value) != true)) {
                    this.UrlMandatSepaSigneField = value;
                    this.RaisePropertyChanged("UrlMandatSepaSigne");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=15)]
        public string AutreNumeroTel {
            get {
                return this.AutreNumeroTelField;
            }
            set {
                if ((object.ReferenceEquals(this.AutreNumeroTelField, value) != true)) {
                    this.AutreNumeroTelField = value;
                    this.RaisePropertyChanged("AutreNumeroTel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=16)]
        public System.Nullable<bool> ChoixFactureElectronique {
            get {
                return this.ChoixFactureElectroniqueField;
            }
            set {
                if ((this.ChoixFactureElectroniqueField.Equals(value) != true)) {
                    this.ChoixFactureElectroniqueField = value;
                    this.RaisePropertyChanged("ChoixFactureElectronique");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=17)]
        public System.Nullable<long> ContactFacture_PivotId {
            get {
                return this.ContactFacture_PivotIdField;
            }
            set {
                if ((this.ContactFacture_PivotIdField.Equals(value) != true)) {
                    this.ContactFacture_PivotIdField = value;
                    this.RaisePropertyChanged("ContactFacture_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=18)]
        public MInterlocuteur ContactFacture {
            get {
                return this.ContactFactureField;
            }
            set {
                if ((object.ReferenceEquals(this.ContactFactureField, value) != true)) {
                    this.ContactFactureField = value;
                    this.RaisePropertyChanged("ContactFacture");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=19)]
        public System.Nullable<bool> TiersPartenaire {
            get {
                return this.TiersPartenaireField;
            }
            set {
                if ((this.TiersPartenaireField.Equals(value) != true)) {
                    this.TiersPartenaireField = value;
                    this.RaisePropertyChanged("TiersPartenaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=20)]
        public CategorieClient CategorieClient {
            get {
                return this.CategorieClientField;
            }
            set {
                if ((this.CategorieClientField.Equals(value) != true)) {
                    this.CategorieClientField = value;
                    this.RaisePropertyChanged("CategorieClient");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=21)]
        public string MPNPartenaire {
            get {
                return this.MPNPartenaireField;
            }
            set {
                if ((object.ReferenceEquals(this.MPNPartenaireField, value) != true)) {
                    this.MPNPartenaireField = value;
                    this.RaisePropertyChanged("MPNPartenaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=22)]
        public SanctionPolicy SanctionPolicy {
            get {
                return this.SanctionPolicyField;
            }
            set {
                if ((this.SanctionPolicyField.Equals(value) != true)) {
                    this.SanctionPolicyField = value;
                    this.RaisePropertyChanged("SanctionPolicy");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=23)]
        public System.Nullable<System.DateTime> SanctionPolicyDateFinAccord {
            get {
                return this.SanctionPolicyDateFinAccordField;
            }
            set {
                if ((this.SanctionPolicyDateFinAccordField.Equals(value) != true)) {
                    this.SanctionPolicyDateFinAccordField = value;
                    this.RaisePropertyChanged("SanctionPolicyDateFinAccord");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=24)]
        public DueDiligence DueDiligence {
            get {
                return this.DueDiligenceField;
            }
            set {
                if ((this.DueDiligenceField.Equals(value) != true)) {
                    this.DueDiligenceField = value;
                    this.RaisePropertyChanged("DueDiligence");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=25)]
        public System.Nullable<System.DateTime> DueDiligenceDateFinAdhesion {
            get {
                return this.DueDiligenceDateFinAdhesionField;
            }
            set {
                if ((this.DueDiligenceDateFinAdhesionField.Equals(value) != true)) {
                    this.DueDiligenceDateFinAdhesionField = value;
                    this.RaisePropertyChanged("DueDiligenceDateFinAdhesion");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="MLignesPieces", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities", ItemName="MLignePiece")]
    public class MLignesPieces : System.Collections.Generic.List<MLignePiece> {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteur", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MInterlocuteur : MInterlocuteurRoot {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MAdresses AdressesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MCompetences CompetencesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string RolesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ListRefProduitsCertifiesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteurRoles InterlocuteurRolesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MCertifications CertificationsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> SolviVanField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersHistoriqueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdSSOField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MAdresses Adresses {
            get {
                return this.AdressesField;
            }
            set {
                if ((object.ReferenceEquals(this.AdressesField, value) != true)) {
                    this.AdressesField = value;
                    this.RaisePropertyChanged("Adresses");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MCompetences Competences {
            get {
                return this.CompetencesField;
            }
            set {
                if ((object.ReferenceEquals(this.CompetencesField, value) != true)) {
                    this.CompetencesField = value;
                    this.RaisePropertyChanged("Competences");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Roles {
            get {
                return this.RolesField;
            }
            set {
                if ((object.ReferenceEquals(this.RolesField, value) != true)) {
                    this.RolesField = value;
                    this.RaisePropertyChanged("Roles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string ListRefProduitsCertifies {
            get {
                return this.ListRefProduitsCertifiesField;
            }
            set {
                if ((object.ReferenceEquals(this.ListRefProduitsCertifiesField, value) != true)) {
                    this.ListRefProduitsCertifiesField = value;
                    this.RaisePropertyChanged("ListRefProduitsCertifies");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public MInterlocuteurRoles InterlocuteurRoles {
            get {
                return this.InterlocuteurRolesField;
            }
            set {
                if ((object.ReferenceEquals(this.InterlocuteurRolesField, value) != true)) {
                    this.InterlocuteurRolesField = value;
                    this.RaisePropertyChanged("InterlocuteurRoles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MCertifications Certifications {
            get {
                return this.CertificationsField;
            }
            set {
                if ((object.ReferenceEquals(this.CertificationsField, value) != true)) {
                    this.CertificationsField = value;
                    this.RaisePropertyChanged("Certifications");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public System.Nullable<bool> SolviVan {
            get {
                return this.SolviVanField;
            }
            set {
                if ((this.SolviVanField.Equals(value) != true)) {
                    this.SolviVanField = value;
                    this.RaisePropertyChanged("SolviVan");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string CodeTiersHistorique {
            get {
                return this.CodeTiersHistoriqueField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersHistoriqueField, value) != true)) {
                    this.CodeTiersHistoriqueField = value;
                    this.RaisePropertyChanged("CodeTiersHistorique");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public string IdSSO {
            get {
                return this.IdSSOField;
            }
            set {
                if ((object.ReferenceEquals(this.IdSSOField, value) != true)) {
                    this.IdSSOField = value;
                    this.RaisePropertyChanged("IdSSO");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="MLignesOpportunites", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities", ItemName="MLigneOpportunite")]
    public class MLignesOpportunites : System.Collections.Generic.List<MLigneOpportunite> {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="MDevisList", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities", ItemName="MDevis")]
    public class MDevisList : System.Collections.Generic.List<MDevis> {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="_BaseTiers", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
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
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLigneParc))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MElementConfigRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MElementConfig))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAgrement))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersTranscoRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersTransco))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersRoot))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiers))]
    public class _BaseTiers : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SiIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime DateModificationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsDeletedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> DSCIDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> ContextNotificationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> LastUpdateSourceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> LastUpdateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> CRMLastUpdateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> CreateDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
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
    [System.Runtime.Serialization.DataContractAttribute(Name="MAdresseRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAdresse))]
    public class MAdresseRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeAdresse TypeAdresseField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NomField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodePays2AlphaField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Adresse1Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Adresse2Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Adresse3Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string VilleField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodePostalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> NPAIField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> Tiers_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> Interlocuteur_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersHistoriqueField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeAdresse TypeAdresse {
            get {
                return this.TypeAdresseField;
            }
            set {
                if ((this.TypeAdresseField.Equals(value) != true)) {
                    this.TypeAdresseField = value;
                    this.RaisePropertyChanged("TypeAdresse");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public string Nom {
            get {
                return this.NomField;
            }
            set {
                if ((object.ReferenceEquals(this.NomField, value) != true)) {
                    this.NomField = value;
                    this.RaisePropertyChanged("Nom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public string CodePays2Alpha {
            get {
                return this.CodePays2AlphaField;
            }
            set {
                if ((object.ReferenceEquals(this.CodePays2AlphaField, value) != true)) {
                    this.CodePays2AlphaField = value;
                    this.RaisePropertyChanged("CodePays2Alpha");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string Adresse1 {
            get {
                return this.Adresse1Field;
            }
            set {
                if ((object.ReferenceEquals(this.Adresse1Field, value) != true)) {
                    this.Adresse1Field = value;
                    this.RaisePropertyChanged("Adresse1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string Adresse2 {
            get {
                return this.Adresse2Field;
            }
            set {
                if ((object.ReferenceEquals(this.Adresse2Field, value) != true)) {
                    this.Adresse2Field = value;
                    this.RaisePropertyChanged("Adresse2");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string Adresse3 {
            get {
                return this.Adresse3Field;
            }
            set {
                if ((object.ReferenceEquals(this.Adresse3Field, value) != true)) {
                    this.Adresse3Field = value;
                    this.RaisePropertyChanged("Adresse3");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public string Ville {
            get {
                return this.VilleField;
            }
            set {
                if ((object.ReferenceEquals(this.VilleField, value) != true)) {
                    this.VilleField = value;
                    this.RaisePropertyChanged("Ville");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string CodePostal {
            get {
                return this.CodePostalField;
            }
            set {
                if ((object.ReferenceEquals(this.CodePostalField, value) != true)) {
                    this.CodePostalField = value;
                    this.RaisePropertyChanged("CodePostal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<bool> NPAI {
            get {
                return this.NPAIField;
            }
            set {
                if ((this.NPAIField.Equals(value) != true)) {
                    this.NPAIField = value;
                    this.RaisePropertyChanged("NPAI");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public System.Nullable<long> Tiers_PivotId {
            get {
                return this.Tiers_PivotIdField;
            }
            set {
                if ((this.Tiers_PivotIdField.Equals(value) != true)) {
                    this.Tiers_PivotIdField = value;
                    this.RaisePropertyChanged("Tiers_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public System.Nullable<long> Interlocuteur_PivotId {
            get {
                return this.Interlocuteur_PivotIdField;
            }
            set {
                if ((this.Interlocuteur_PivotIdField.Equals(value) != true)) {
                    this.Interlocuteur_PivotIdField = value;
                    this.RaisePropertyChanged("Interlocuteur_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public string CodeTiersHistorique {
            get {
                return this.CodeTiersHistoriqueField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersHistoriqueField, value) != true)) {
                    this.CodeTiersHistoriqueField = value;
                    this.RaisePropertyChanged("CodeTiersHistorique");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MAdresse", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MAdresse : MAdresseRoot {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteur InterlocuteurField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MInterlocuteur Interlocuteur {
            get {
                return this.InterlocuteurField;
            }
            set {
                if ((object.ReferenceEquals(this.InterlocuteurField, value) != true)) {
                    this.InterlocuteurField = value;
                    this.RaisePropertyChanged("Interlocuteur");
                }
            }
        }
    }
}
