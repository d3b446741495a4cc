namespace Sage.Eb.SolviVan.MCommerceSoap {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="_BaseCommerce", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MDevis))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MOpportunite))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLigneOpportunite))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLignePiece))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MSession))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MSite))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MSeance))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MDemande))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MSuiviConsommation))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MActivite))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MDossierStagiaire))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MDevisCiel))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLead))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MCampagne))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MAvisEcheance))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MLigneAvisEcheance))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MPiece))]
    public class _BaseCommerce : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string siIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long pivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime dateModificationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool isDeletedField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> dSCIDField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> contextNotificationField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> lastUpdateSourceField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> lastUpdateField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> cRMLastUpdateField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> createDateField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string cRMGuidField;

        [System.ComponentModel.BrowsableAttribute(false)]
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
                return this.siIdField;
            }
            set {
                if ((object.ReferenceEquals(this.siIdField, value) != true)) {
                    this.siIdField = value;
                    this.RaisePropertyChanged("SiId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public long PivotId {
            get {
                return this.pivotIdField;
            }
            set {
                if ((this.pivotIdField.Equals(value) != true)) {
                    this.pivotIdField = value;
                    this.RaisePropertyChanged("PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.DateTime DateModification {
            get {
                return this.dateModificationField;
            }
            set {
                if ((this.dateModificationField.Equals(value) != true)) {
                    this.dateModificationField = value;
                    this.RaisePropertyChanged("DateModification");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public bool IsDeleted {
            get {
                return this.isDeletedField;
            }
            set {
                if ((this.isDeletedField.Equals(value) != true)) {
                    this.isDeletedField = value;
                    this.RaisePropertyChanged("IsDeleted");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Nullable<long> DSCID {
            get {
                return this.dSCIDField;
            }
            set {
                if ((this.dSCIDField.Equals(value) != true)) {
                    this.dSCIDField = value;
                    this.RaisePropertyChanged("DSCID");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Nullable<long> ContextNotification {
            get {
                return this.contextNotificationField;
            }
            set {
                if ((this.contextNotificationField.Equals(value) != true)) {
                    this.contextNotificationField = value;
                    this.RaisePropertyChanged("ContextNotification");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public System.Nullable<int> LastUpdateSource {
            get {
                return this.lastUpdateSourceField;
            }
            set {
                if ((this.lastUpdateSourceField.Equals(value) != true)) {
                    this.lastUpdateSourceField = value;
                    this.RaisePropertyChanged("LastUpdateSource");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public System.Nullable<System.DateTime> LastUpdate {
            get {
                return this.lastUpdateField;
            }
            set {
                if ((this.lastUpdateField.Equals(value) != true)) {
                    this.lastUpdateField = value;
                    this.RaisePropertyChanged("LastUpdate");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<System.DateTime> CRMLastUpdate {
            get {
                return this.cRMLastUpdateField;
            }
            set {
                if ((this.cRMLastUpdateField.Equals(value) != true)) {
                    this.cRMLastUpdateField = value;
                    this.RaisePropertyChanged("CRMLastUpdate");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public System.Nullable<System.DateTime> CreateDate {
            get {
                return this.createDateField;
            }
            set {
                if ((this.createDateField.Equals(value) != true)) {
                    this.createDateField = value;
                    this.RaisePropertyChanged("CreateDate");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public string CRMGuid {
            get {
                return this.cRMGuidField;
            }
            set {
                if ((object.ReferenceEquals(this.cRMGuidField, value) != true)) {
                    this.cRMGuidField = value;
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
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDevis", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MDevis : _BaseCommerce {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string iD_DevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> versionDevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> dateDevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutDevis statutDevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private RaisonStatutDevis raisonStatutDevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string modePaiementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutPaiement statutPaiementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string iD_TransactionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string apporteurAffaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string prescripteurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string natureDevisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string canalVenteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string codeCampagneField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime dateValeurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime dateRetourDevisEnvisageeField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string proprietaireField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string adresseEmailField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string modeEnvoiField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> proformatField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string uRL_DevisPDFField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MOpportunite opportuniteField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> opportunite_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers tiersField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long tiers_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers revendeurField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> revendeur_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers tiersFactureField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> tiersFacture_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers tiersLivreField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> tiersLivre_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> livreClientFinalField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MInterlocuteur interlocuteurEnvoiField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> interlocuteurEnvoi_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string new_ContenuDevisXMLField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string codeTiersHistoriqueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> montantHTField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> montantTTCField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> mandatSepaSigneField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutValidation validationFinanciereField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutValidation validationADVField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string testField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string IdDevis {
            get {
                return this.iD_DevisField;
            }
            set {
                if ((object.ReferenceEquals(this.iD_DevisField, value) != true)) {
                    this.iD_DevisField = value;
                    this.RaisePropertyChanged("IdDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<int> VersionDevis {
            get {
                return this.versionDevisField;
            }
            set {
                if ((this.versionDevisField.Equals(value) != true)) {
                    this.versionDevisField = value;
                    this.RaisePropertyChanged("VersionDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.Nullable<System.DateTime> DateDevis {
            get {
                return this.dateDevisField;
            }
            set {
                if ((this.dateDevisField.Equals(value) != true)) {
                    this.dateDevisField = value;
                    this.RaisePropertyChanged("DateDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public StatutDevis StatutDevis {
            get {
                return this.statutDevisField;
            }
            set {
                if ((this.statutDevisField.Equals(value) != true)) {
                    this.statutDevisField = value;
                    this.RaisePropertyChanged("StatutDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public RaisonStatutDevis RaisonStatutDevis {
            get {
                return this.raisonStatutDevisField;
            }
            set {
                if ((this.raisonStatutDevisField.Equals(value) != true)) {
                    this.raisonStatutDevisField = value;
                    this.RaisePropertyChanged("RaisonStatutDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string ModePaiement {
            get {
                return this.modePaiementField;
            }
            set {
                if ((object.ReferenceEquals(this.modePaiementField, value) != true)) {
                    this.modePaiementField = value;
                    this.RaisePropertyChanged("ModePaiement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public StatutPaiement StatutPaiement {
            get {
                return this.statutPaiementField;
            }
            set {
                if ((this.statutPaiementField.Equals(value) != true)) {
                    this.statutPaiementField = value;
                    this.RaisePropertyChanged("StatutPaiement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string IdTransaction {
            get {
                return this.iD_TransactionField;
            }
            set {
                if ((object.ReferenceEquals(this.iD_TransactionField, value) != true)) {
                    this.iD_TransactionField = value;
                    this.RaisePropertyChanged("IdTransaction");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public string ApporteurAffaire {
            get {
                return this.apporteurAffaireField;
            }
            set {
                if ((object.ReferenceEquals(this.apporteurAffaireField, value) != true)) {
                    this.apporteurAffaireField = value;
                    this.RaisePropertyChanged("ApporteurAffaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public string Prescripteur {
            get {
                return this.prescripteurField;
            }
            set {
                if ((object.ReferenceEquals(this.prescripteurField, value) != true)) {
                    this.prescripteurField = value;
                    this.RaisePropertyChanged("Prescripteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public string NatureDevis {
            get {
                return this.natureDevisField;
            }
            set {
                if ((object.ReferenceEquals(this.natureDevisField, value) != true)) {
                    this.natureDevisField = value;
                    this.RaisePropertyChanged("NatureDevis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public string CanalVente {
            get {
                return this.canalVenteField;
            }
            set {
                if ((object.ReferenceEquals(this.canalVenteField, value) != true)) {
                    this.canalVenteField = value;
                    this.RaisePropertyChanged("CanalVente");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public string CodeCampagne {
            get {
                return this.codeCampagneField;
            }
            set {
                if ((object.ReferenceEquals(this.codeCampagneField, value) != true)) {
                    this.codeCampagneField = value;
                    this.RaisePropertyChanged("CodeCampagne");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=13)]
        public System.DateTime DateValeur {
            get {
                return this.dateValeurField;
            }
            set {
                if ((this.dateValeurField.Equals(value) != true)) {
                    this.dateValeurField = value;
                    this.RaisePropertyChanged("DateValeur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=14)]
        public System.DateTime DateRetourDevisEnvisagee {
            get {
                return this.dateRetourDevisEnvisageeField;
            }
            set {
                if ((this.dateRetourDevisEnvisageeField.Equals(value) != true)) {
                    this.dateRetourDevisEnvisageeField = value;
                    this.RaisePropertyChanged("DateRetourDevisEnvisagee");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=15)]
        public string Proprietaire {
            get {
                return this.proprietaireField;
            }
            set {
                if ((object.ReferenceEquals(this.proprietaireField, value) != true)) {
                    this.proprietaireField = value;
                    this.RaisePropertyChanged("Proprietaire");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=16)]
        public string AdresseEmail {
            get {
                return this.adresseEmailField;
            }
            set {
                if ((object.ReferenceEquals(this.adresseEmailField, value) != true)) {
                    this.adresseEmailField = value;
                    this.RaisePropertyChanged("AdresseEmail");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=17)]
        public string ModeEnvoi {
            get {
                return this.modeEnvoiField;
            }
            set {
                if ((object.ReferenceEquals(this.modeEnvoiField, value) != true)) {
                    this.modeEnvoiField = value;
                    this.RaisePropertyChanged("ModeEnvoi");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=18)]
        public System.Nullable<bool> Proformat {
            get {
                return this.proformatField;
            }
            set {
                if ((this.proformatField.Equals(value) != true)) {
                    this.proformatField = value;
                    this.RaisePropertyChanged("Proformat");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=19)]
        public string UrlDevisPDF {
            get {
                return this.uRL_DevisPDFField;
            }
            set {
                if ((object.ReferenceEquals(this.uRL_DevisPDFField, value) != true)) {
                    this.uRL_DevisPDFField = value;
                    this.RaisePropertyChanged("UrlDevisPDF");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=20)]
        public MOpportunite Opportunite {
            get {
                return this.opportuniteField;
            }
            set {
                if ((object.ReferenceEquals(this.opportuniteField, value) != true)) {
                    this.opportuniteField = value;
                    this.RaisePropertyChanged("Opportunite");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=21)]
        public System.Nullable<long> Opportunite_PivotId {
            get {
                return this.opportunite_PivotIdField;
            }
            set {
                if ((this.opportunite_PivotIdField.Equals(value) != true)) {
                    this.opportunite_PivotIdField = value;
                    this.RaisePropertyChanged("Opportunite_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=22)]
        public MTiers Tiers {
            get {
                return this.tiersField;
            }
            set {
                if ((object.ReferenceEquals(this.tiersField, value) != true)) {
                    this.tiersField = value;
                    this.RaisePropertyChanged("Tiers");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=23)]
        public long Tiers_PivotId {
            get {
                return this.tiers_PivotIdField;
            }
            set {
                if ((this.tiers_PivotIdField.Equals(value) != true)) {
                    this.tiers_PivotIdField = value;
                    this.RaisePropertyChanged("Tiers_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=24)]
        public MTiers Revendeur {
            get {
                return this.revendeurField;
            }
            set {
                if ((object.ReferenceEquals(this.revendeurField, value) != true)) {
                    this.revendeurField = value;
                    this.RaisePropertyChanged("Revendeur");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=25)]
        public System.Nullable<long> Revendeur_PivotId {
            get {
                return this.revendeur_PivotIdField;
            }
            set {
                if ((this.revendeur_PivotIdField.Equals(value) != true)) {
                    this.revendeur_PivotIdField = value;
                    this.RaisePropertyChanged("Revendeur_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=26)]
        public MTiers TiersFacture {
            get {
                return this.tiersFactureField;
            }
            set {
                if ((object.ReferenceEquals(this.tiersFactureField, value) != true)) {
                    this.tiersFactureField = value;
                    this.RaisePropertyChanged("TiersFacture");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=27)]
        public System.Nullable<long> TiersFacture_PivotId {
            get {
                return this.tiersFacture_PivotIdField;
            }
            set {
                if ((this.tiersFacture_PivotIdField.Equals(value) != true)) {
                    this.tiersFacture_PivotIdField = value;
                    this.RaisePropertyChanged("TiersFacture_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=28)]
        public MTiers TiersLivre {
            get {
                return this.tiersLivreField;
            }
            set {
                if ((object.ReferenceEquals(this.tiersLivreField, value) != true)) {
                    this.tiersLivreField = value;
                    this.RaisePropertyChanged("TiersLivre");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=29)]
        public System.Nullable<long> TiersLivre_PivotId {
            get {
                return this.tiersLivre_PivotIdField;
            }
            set {
                if ((this.tiersLivre_PivotIdField.Equals(value) != true)) {
                    this.tiersLivre_PivotIdField = value;
                    this.RaisePropertyChanged("TiersLivre_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=30)]
        public System.Nullable<bool> LivreClientFinal {
            get {
                return this.livreClientFinalField;
            }
            set {
                if ((this.livreClientFinalField.Equals(value) != true)) {
                    this.livreClientFinalField = value;
                    this.RaisePropertyChanged("LivreClientFinal");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=31)]
        public MInterlocuteur InterlocuteurEnvoi {
            get {
                return this.interlocuteurEnvoiField;
            }
            set {
                if ((object.ReferenceEquals(this.interlocuteurEnvoiField, value) != true)) {
                    this.interlocuteurEnvoiField = value;
                    this.RaisePropertyChanged("InterlocuteurEnvoi");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=32)]
        public System.Nullable<long> InterlocuteurEnvoi_PivotId {
            get {
                return this.interlocuteurEnvoi_PivotIdField;
            }
            set {
                if ((this.interlocuteurEnvoi_PivotIdField.Equals(value) != true)) {
                    this.interlocuteurEnvoi_PivotIdField = value;
                    this.RaisePropertyChanged("InterlocuteurEnvoi_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=33)]
        public string New_ContenuDevisXML {
            get {
                return this.new_ContenuDevisXMLField;
            }
            set {
                if ((object.ReferenceEquals(this.new_ContenuDevisXMLField, value) != true)) {
                    this.new_ContenuDevisXMLField = value;
                    this.RaisePropertyChanged("New_ContenuDevisXML");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=34)]
        public string CodeTiersHistorique {
            get {
                return this.codeTiersHistoriqueField;
            }
            set {
                if ((object.ReferenceEquals(this.codeTiersHistoriqueField, value) != true)) {
                    this.codeTiersHistoriqueField = value;
                    this.RaisePropertyChanged("CodeTiersHistorique");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=35)]
        public System.Nullable<double> MontantHT {
            get {
                return this.montantHTField;
            }
            set {
                if ((this.montantHTField.Equals(value) != true)) {
                    this.montantHTField = value;
                    this.RaisePropertyChanged("MontantHT");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=36)]
        public System.Nullable<double> MontantTTC {
            get {
                return this.montantTTCField;
            }
            set {
                if ((this.montantTTCField.Equals(value) != true)) {
                    this.montantTTCField = value;
                    this.RaisePropertyChanged("MontantTTC");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=37)]
        public System.Nullable<bool> MandatSepaSigne {
            get {
                return this.mandatSepaSigneField;
            }
            set {
                if ((this.mandatSepaSigneField.Equals(value) != true)) {
                    this.mandatSepaSigneField = value;
                    this.RaisePropertyChanged("MandatSepaSigne");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=38)]
        public StatutValidation ValidationFinanciere {
            get {
                return this.validationFinanciereField;
            }
            set {
                if ((this.validationFinanciereField.Equals(value) != true)) {
                    this.validationFinanciereField = value;
                    this.RaisePropertyChanged("ValidationFinanciere");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=39)]
        public StatutValidation ValidationADV {
            get {
                return this.validationADVField;
            }
            set {
                if ((this.validationADVField.Equals(value) != true)) {
                    this.validationADVField = value;
                    this.RaisePropertyChanged("ValidationADV");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=40)]
        public string Test {
            get {
                return this.testField;
            }
            set {
                if ((object.ReferenceEquals(this.testField, value) != true)) {
                    this.testField = value;
                    this.RaisePropertyChanged("Test");
                }
            }
        }
    }
}
