namespace Sage.Eb.SolviVan.MCommerceSoap {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDevisSI7", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MDevisSI7 : MDevisBaseCT7SI7 {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool AssistanceDelegueeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeFrequenceFacturationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime DateRecalculAssistanceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateFinField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdElementInactiverField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdTiersApporteurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcSoldList ParcSoldsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParticipantsFormationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTRemisePartenaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTFraisDepltField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTNonProratiseField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTTheoriqueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTApresRemisesRecurrentField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal MontantHTTotalRemiseClientField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumElementParcPereField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumVersionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumElementParcModifieField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ContactClientField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> NbrParticipantsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumSerieUpselleeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeOpecomField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ReferenceArticlePereField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TelContactClientField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DureeEngagementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MotifRemiseManuelleField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NiveauFonctionnelField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SupportLivraisonField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TypeModificationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UsageField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumOctaveRevendeurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParcFoncLevelField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParcClientOSField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParcSSTypoField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParcDiffSupportField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TypeTVAField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParcUsageField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool AssistanceDeleguee {
            get {
                return this.AssistanceDelegueeField;
            }
            set {
                if ((this.AssistanceDelegueeField.Equals(value) != true)) {
                    this.AssistanceDelegueeField = value;
                    this.RaisePropertyChanged("AssistanceDeleguee");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeFrequenceFacturation {
            get {
                return this.CodeFrequenceFacturationField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeFrequenceFacturationField, value) != true)) {
                    this.CodeFrequenceFacturationField = value;
                    this.RaisePropertyChanged("CodeFrequenceFacturation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime DateRecalculAssistance {
            get {
                return this.DateRecalculAssistanceField;
            }
            set {
                if ((this.DateRecalculAssistanceField.Equals(value) != true)) {
                    this.DateRecalculAssistanceField = value;
                    this.RaisePropertyChanged("DateRecalculAssistance");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public System.Nullable<System.DateTime> DateFin {
            get {
                return this.DateFinField;
            }
            set {
                if ((this.DateFinField.Equals(value) != true)) {
                    this.DateFinField = value;
                    this.RaisePropertyChanged("DateFin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string IdElementInactiver {
            get {
                return this.IdElementInactiverField;
            }
            set {
                if ((object.ReferenceEquals(this.IdElementInactiverField, value) != true)) {
                    this.IdElementInactiverField = value;
                    this.RaisePropertyChanged("IdElementInactiver");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string IdTiersApporteur {
            get {
                return this.IdTiersApporteurField;
            }
            set {
                if ((object.ReferenceEquals(this.IdTiersApporteurField, value) != true)) {
                    this.IdTiersApporteurField = value;
                    this.RaisePropertyChanged("IdTiersApporteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public ParcSoldList ParcSolds {
            get {
                return this.ParcSoldsField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcSoldsField, value) != true)) {
                    this.ParcSoldsField = value;
                    this.RaisePropertyChanged("ParcSolds");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string ParticipantsFormation {
            get {
                return this.ParticipantsFormationField;
            }
            set {
                if ((object.ReferenceEquals(this.ParticipantsFormationField, value) != true)) {
                    this.ParticipantsFormationField = value;
                    this.RaisePropertyChanged("ParticipantsFormation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public decimal MontantHTRemisePartenaire {
            get {
                return this.MontantHTRemisePartenaireField;
            }
            set {
                if ((this.MontantHTRemisePartenaireField.Equals(value) != true)) {
                    this.MontantHTRemisePartenaireField = value;
                    this.RaisePropertyChanged("MontantHTRemisePartenaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public decimal MontantHTFraisDeplt {
            get {
                return this.MontantHTFraisDepltField;
            }
            set {
                if ((this.MontantHTFraisDepltField.Equals(value) != true)) {
                    this.MontantHTFraisDepltField = value;
                    this.RaisePropertyChanged("MontantHTFraisDeplt");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public decimal MontantHTNonProratise {
            get {
                return this.MontantHTNonProratiseField;
            }
            set {
                if ((this.MontantHTNonProratiseField.Equals(value) != true)) {
                    this.MontantHTNonProratiseField = value;
                    this.RaisePropertyChanged("MontantHTNonProratise");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public decimal MontantHTTheorique {
            get {
                return this.MontantHTTheoriqueField;
            }
            set {
                if ((this.MontantHTTheoriqueField.Equals(value) != true)) {
                    this.MontantHTTheoriqueField = value;
                    this.RaisePropertyChanged("MontantHTTheorique");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public decimal MontantHTApresRemisesRecurrent {
            get {
                return this.MontantHTApresRemisesRecurrentField;
            }
            set {
                if ((this.MontantHTApresRemisesRecurrentField.Equals(value) != true)) {
                    this.MontantHTApresRemisesRecurrentField = value;
                    this.RaisePropertyChanged("MontantHTApresRemisesRecurrent");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=13)]
        public decimal MontantHTTotalRemiseClient {
            get {
                return this.MontantHTTotalRemiseClientField;
            }
            set {
                if ((this.MontantHTTotalRemiseClientField.Equals(value) != true)) {
                    this.MontantHTTotalRemiseClientField = value;
                    this.RaisePropertyChanged("MontantHTTotalRemiseClient");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=14)]
        public string NumElementParcPere {
            get {
                return this.NumElementParcPereField;
            }
            set {
                if ((object.ReferenceEquals(this.NumElementParcPereField, value) != true)) {
                    this.NumElementParcPereField = value;
                    this.RaisePropertyChanged("NumElementParcPere");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=15)]
        public string NumVersion {
            get {
                return this.NumVersionField;
            }
            set {
                if ((object.ReferenceEquals(this.NumVersionField, value) != true)) {
                    this.NumVersionField = value;
                    this.RaisePropertyChanged("NumVersion");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=16)]
        public string NumElementParcModifie {
            get {
                return this.NumElementParcModifieField;
            }
            set {
                if ((object.ReferenceEquals(this.NumElementParcModifieField, value) != true)) {
                    this.NumElementParcModifieField = value;
                    this.RaisePropertyChanged("NumElementParcModifie");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=17)]
        public string ContactClient {
            get {
                return this.ContactClientField;
            }
            set {
                if ((object.ReferenceEquals(this.ContactClientField, value) != true)) {
                    this.ContactClientField = value;
                    this.RaisePropertyChanged("ContactClient");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=18)]
        public System.Nullable<int> NbrParticipants {
            get {
                return this.NbrParticipantsField;
            }
            set {
                if ((this.NbrParticipantsField.Equals(value) != true)) {
                    this.NbrParticipantsField = value;
                    this.RaisePropertyChanged("NbrParticipants");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=19)]
        public string NumSerieUpsellee {
            get {
                return this.NumSerieUpselleeField;
            }
            set {
                if ((object.ReferenceEquals(this.NumSerieUpselleeField, value) != true)) {
                    this.NumSerieUpselleeField = value;
                    this.RaisePropertyChanged("NumSerieUpsellee");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=20)]
        public string CodeOpecom {
            get {
                return this.CodeOpecomField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeOpecomField, value) != true)) {
                    this.CodeOpecomField = value;
                    this.RaisePropertyChanged("CodeOpecom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=21)]
        public string ReferenceArticlePere {
            get {
                return this.ReferenceArticlePereField;
            }
            set {
                if ((object.ReferenceEquals(this.ReferenceArticlePereField, value) != true)) {
                    this.ReferenceArticlePereField = value;
                    this.RaisePropertyChanged("ReferenceArticlePere");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=22)]
        public string TelContactClient {
            get {
                return this.TelContactClientField;
            }
            set {
                if ((object.ReferenceEquals(this.TelContactClientField, value) != true)) {
                    this.TelContactClientField = value;
                    this.RaisePropertyChanged("TelContactClient");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=23)]
        public string DureeEngagement {
            get {
                return this.DureeEngagementField;
            }
            set {
                if ((object.ReferenceEquals(this.DureeEngagementField, value) != true)) {
                    this.DureeEngagementField = value;
                    this.RaisePropertyChanged("DureeEngagement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=24)]
        public string MotifRemiseManuelle {
            get {
                return this.MotifRemiseManuelleField;
            }
            set {
                if ((object.ReferenceEquals(this.MotifRemiseManuelleField, value) != true)) {
                    this.MotifRemiseManuelleField = value;
                    this.RaisePropertyChanged("MotifRemiseManuelle");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=25)]
        public string NiveauFonctionnel {
            get {
                return this.NiveauFonctionnelField;
            }
            set {
                if ((object.ReferenceEquals(this.NiveauFonctionnelField, value) != true)) {
                    this.NiveauFonctionnelField = value;
                    this.RaisePropertyChanged("NiveauFonctionnel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=26)]
        public string SupportLivraison {
            get {
                return this.SupportLivraisonField;
            }
            set {
                if ((object.ReferenceEquals(this.SupportLivraisonField, value) != true)) {
                    this.SupportLivraisonField = value;
                    this.RaisePropertyChanged("SupportLivraison");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=27)]
        public string TypeModification {
            get {
                return this.TypeModificationField;
            }
            set {
                if ((object.ReferenceEquals(this.TypeModificationField, value) != true)) {
                    this.TypeModificationField = value;
                    this.RaisePropertyChanged("TypeModification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=28)]
        public string Usage {
            get {
                return this.UsageField;
            }
            set {
                if ((object.ReferenceEquals(this.UsageField, value) != true)) {
                    this.UsageField = value;
                    this.RaisePropertyChanged("Usage");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=29)]
        public string NumOctaveRevendeur {
            get {
                return this.NumOctaveRevendeurField;
            }
            set {
                if ((object.ReferenceEquals(this.NumOctaveRevendeurField, value) != true)) {
                    this.NumOctaveRevendeurField = value;
                    this.RaisePropertyChanged("NumOctaveRevendeur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=30)]
        public string ParcFoncLevel {
            get {
                return this.ParcFoncLevelField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcFoncLevelField, value) != true)) {
                    this.ParcFoncLevelField = value;
                    this.RaisePropertyChanged("ParcFoncLevel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=31)]
        public string ParcClientOS {
            get {
                return this.ParcClientOSField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcClientOSField, value) != true)) {
                    this.ParcClientOSField = value;
                    this.RaisePropertyChanged("ParcClientOS");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=32)]
        public string ParcSSTypo {
            get {
                return this.ParcSSTypoField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcSSTypoField, value) != true)) {
                    this.ParcSSTypoField = value;
                    this.RaisePropertyChanged("ParcSSTypo");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=33)]
        public string ParcDiffSupport {
            get {
                return this.ParcDiffSupportField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcDiffSupportField, value) != true)) {
                    this.ParcDiffSupportField = value;
                    this.RaisePropertyChanged("ParcDiffSupport");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=34)]
        public string TypeTVA {
            get {
                return this.TypeTVAField;
            }
            set {
                if ((object.ReferenceEquals(this.TypeTVAField, value) != true)) {
                    this.TypeTVAField = value;
                    this.RaisePropertyChanged("TypeTVA");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=35)]
        public string ParcUsage {
            get {
                return this.ParcUsageField;
            }
            set {
                if ((object.ReferenceEquals(this.ParcUsageField, value) != true)) {
                    this.ParcUsageField = value;
                    this.RaisePropertyChanged("ParcUsage");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="MDevisSI7List", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities", ItemName="MDevisSI7")]
    [System.SerializableAttribute()]
    public class MDevisSI7List : System.Collections.Generic.List<MDevisSI7> {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.CollectionDataContractAttribute(Name="ParcSoldList", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities", ItemName="ParcSold")]
    [System.SerializableAttribute()]
    public class ParcSoldList : System.Collections.Generic.List<ParcSold> {
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ParcSold", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class ParcSold : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string QuantitesTranchesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UnitesTranchesField;
        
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
        public string QuantitesTranches {
            get {
                return this.QuantitesTranchesField;
            }
            set {
                if ((object.ReferenceEquals(this.QuantitesTranchesField, value) != true)) {
                    this.QuantitesTranchesField = value;
                    this.RaisePropertyChanged("QuantitesTranches");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string UnitesTranches {
            get {
                return this.UnitesTranchesField;
            }
            set {
                if ((object.ReferenceEquals(this.UnitesTranchesField, value) != true)) {
                    this.UnitesTranchesField = value;
                    this.RaisePropertyChanged("UnitesTranches");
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
    [System.Runtime.Serialization.DataContractAttribute(Name="MLeadBody", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLeadBody : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private Civilite CiviliteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodePostalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateMiseEnPlaceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DecideurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DescriptifProjetEtEnjeuxField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DeviseField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private EcheanceProjetSouhaiteLead EcheanceProjetSouchaiteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string EmailField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private EvaluationLead EvaluationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NomField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NomTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PrenomField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Rue1Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Rue2Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Rue3Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SIRETField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private SourceLead SourceLeadField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SujetField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TelProfessionnelField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeProjet TypeProjetField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeTiersLead TypeTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string VilleField;
        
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
        public Civilite Civilite {
            get {
                return this.CiviliteField;
            }
            set {
                if ((this.CiviliteField.Equals(value) != true)) {
                    this.CiviliteField = value;
                    this.RaisePropertyChanged("Civilite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> DateMiseEnPlace {
            get {
                return this.DateMiseEnPlaceField;
            }
            set {
                if ((this.DateMiseEnPlaceField.Equals(value) != true)) {
                    this.DateMiseEnPlaceField = value;
                    this.RaisePropertyChanged("DateMiseEnPlace");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Decideur {
            get {
                return this.DecideurField;
            }
            set {
                if ((object.ReferenceEquals(this.DecideurField, value) != true)) {
                    this.DecideurField = value;
                    this.RaisePropertyChanged("Decideur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string DescriptifProjetEtEnjeux {
            get {
                return this.DescriptifProjetEtEnjeuxField;
            }
            set {
                if ((object.ReferenceEquals(this.DescriptifProjetEtEnjeuxField, value) != true)) {
                    this.DescriptifProjetEtEnjeuxField = value;
                    this.RaisePropertyChanged("DescriptifProjetEtEnjeux");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Devise {
            get {
                return this.DeviseField;
            }
            set {
                if ((object.ReferenceEquals(this.DeviseField, value) != true)) {
                    this.DeviseField = value;
                    this.RaisePropertyChanged("Devise");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public EcheanceProjetSouhaiteLead EcheanceProjetSouchaite {
            get {
                return this.EcheanceProjetSouchaiteField;
            }
            set {
                if ((this.EcheanceProjetSouchaiteField.Equals(value) != true)) {
                    this.EcheanceProjetSouchaiteField = value;
                    this.RaisePropertyChanged("EcheanceProjetSouchaite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Email {
            get {
                return this.EmailField;
            }
            set {
                if ((object.ReferenceEquals(this.EmailField, value) != true)) {
                    this.EmailField = value;
                    this.RaisePropertyChanged("Email");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public EvaluationLead Evaluation {
            get {
                return this.EvaluationField;
            }
            set {
                if ((this.EvaluationField.Equals(value) != true)) {
                    this.EvaluationField = value;
                    this.RaisePropertyChanged("Evaluation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NomTiers {
            get {
                return this.NomTiersField;
            }
            set {
                if ((object.ReferenceEquals(this.NomTiersField, value) != true)) {
                    this.NomTiersField = value;
                    this.RaisePropertyChanged("NomTiers");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Prenom {
            get {
                return this.PrenomField;
            }
            set {
                if ((object.ReferenceEquals(this.PrenomField, value) != true)) {
                    this.PrenomField = value;
                    this.RaisePropertyChanged("Prenom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Rue1 {
            get {
                return this.Rue1Field;
            }
            set {
                if ((object.ReferenceEquals(this.Rue1Field, value) != true)) {
                    this.Rue1Field = value;
                    this.RaisePropertyChanged("Rue1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Rue2 {
            get {
                return this.Rue2Field;
            }
            set {
                if ((object.ReferenceEquals(this.Rue2Field, value) != true)) {
                    this.Rue2Field = value;
                    this.RaisePropertyChanged("Rue2");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Rue3 {
            get {
                return this.Rue3Field;
            }
            set {
                if ((object.ReferenceEquals(this.Rue3Field, value) != true)) {
                    this.Rue3Field = value;
                    this.RaisePropertyChanged("Rue3");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SIRET {
            get {
                return this.SIRETField;
            }
            set {
                if ((object.ReferenceEquals(this.SIRETField, value) != true)) {
                    this.SIRETField = value;
                    this.RaisePropertyChanged("SIRET");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public SourceLead SourceLead {
            get {
                return this.SourceLeadField;
            }
            set {
                if ((this.SourceLeadField.Equals(value) != true)) {
                    this.SourceLeadField = value;
                    this.RaisePropertyChanged("SourceLead");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Sujet {
            get {
                return this.SujetField;
            }
            set {
                if ((object.ReferenceEquals(this.SujetField, value) != true)) {
                    this.SujetField = value;
                    this.RaisePropertyChanged("Sujet");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TelProfessionnel {
            get {
                return this.TelProfessionnelField;
            }
            set {
                if ((object.ReferenceEquals(this.TelProfessionnelField, value) != true)) {
                    this.TelProfessionnelField = value;
                    this.RaisePropertyChanged("TelProfessionnel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeProjet TypeProjet {
            get {
                return this.TypeProjetField;
            }
            set {
                if ((this.TypeProjetField.Equals(value) != true)) {
                    this.TypeProjetField = value;
                    this.RaisePropertyChanged("TypeProjet");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeTiersLead TypeTiers {
            get {
                return this.TypeTiersField;
            }
            set {
                if ((this.TypeTiersField.Equals(value) != true)) {
                    this.TypeTiersField = value;
                    this.RaisePropertyChanged("TypeTiers");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
    [System.Runtime.Serialization.DataContractAttribute(Name="MLeadFooter", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLeadFooter : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutLead StatutField;
        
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
        public StatutLead Statut {
            get {
                return this.StatutField;
            }
            set {
                if ((this.StatutField.Equals(value) != true)) {
                    this.StatutField = value;
                    this.RaisePropertyChanged("Statut");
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
}
