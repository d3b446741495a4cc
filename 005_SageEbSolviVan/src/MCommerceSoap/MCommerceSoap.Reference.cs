namespace Sage.Eb.SolviVan.MCommerceSoap {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLigneParc", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MLigneParc : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcHeader HeaderField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcService ServiceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcEquipement EquipementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcLifeTime CycleDeVieField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private ParcFinance FinanceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MElementConfigs ElementConfigsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MConnexion ConnexionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MLignesParcs LigneParcEnfantsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> RisqueResiliationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateScoringField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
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

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MElementConfigRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Sage.Eb.SolviVan.MCommerceSoap.MElementConfig))]
    public class MElementConfigRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeCompteur TypeCompteurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> QuantiteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumeroTrancheField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long LigneParc_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeCompteur TypeCompteur {
            get {
                return this.TypeCompteurField;
            }
            set {
                if ((this.TypeCompteurField.Equals(value) != true)) {
                    this.TypeCompteurField = value;
                    this.RaisePropertyChanged("TypeCompteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public System.Nullable<double> Quantite {
            get {
                return this.QuantiteField;
            }
            set {
                if ((this.QuantiteField.Equals(value) != true)) {
                    this.QuantiteField = value;
                    this.RaisePropertyChanged("Quantite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public string NumeroTranche {
            get {
                return this.NumeroTrancheField;
            }
            set {
                if ((object.ReferenceEquals(this.NumeroTrancheField, value) != true)) {
                    this.NumeroTrancheField = value;
                    this.RaisePropertyChanged("NumeroTranche");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public long LigneParc_PivotId {
            get {
                return this.LigneParc_PivotIdField;
            }
            set {
                if ((this.LigneParc_PivotIdField.Equals(value) != true)) {
                    this.LigneParc_PivotIdField = value;
                    this.RaisePropertyChanged("LigneParc_PivotId");
                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MElementConfig", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MElementConfig : MElementConfigRoot {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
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
    [System.Runtime.Serialization.DataContractAttribute(Name="MAgrement", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MAgrement : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private PartenariatAgrege PartenariatAgregeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private RaisonStatutAgrement RaisonStatutField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private NiveauAgrement NiveauAgrementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool AgrementSigneField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool RedevanceAnnuellePayeeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool InvestissementMKGField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool InvestissementFormationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> EligibleHotLineField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateDebutAgrementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateFinAgrementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTypePartenariat PartenariatField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> Partenariat_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long PartenaireAssosocie_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PartenariatAgrege PartenariatAgrege {
            get {
                return this.PartenariatAgregeField;
            }
            set {
                if ((this.PartenariatAgregeField.Equals(value) != true)) {
                    this.PartenariatAgregeField = value;
                    this.RaisePropertyChanged("PartenariatAgrege");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public RaisonStatutAgrement RaisonStatut {
            get {
                return this.RaisonStatutField;
            }
            set {
                if ((this.RaisonStatutField.Equals(value) != true)) {
                    this.RaisonStatutField = value;
                    this.RaisePropertyChanged("RaisonStatut");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public NiveauAgrement NiveauAgrement {
            get {
                return this.NiveauAgrementField;
            }
            set {
                if ((this.NiveauAgrementField.Equals(value) != true)) {
                    this.NiveauAgrementField = value;
                    this.RaisePropertyChanged("NiveauAgrement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public bool AgrementSigne {
            get {
                return this.AgrementSigneField;
            }
            set {
                if ((this.AgrementSigneField.Equals(value) != true)) {
                    this.AgrementSigneField = value;
                    this.RaisePropertyChanged("AgrementSigne");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public bool RedevanceAnnuellePayee {
            get {
                return this.RedevanceAnnuellePayeeField;
            }
            set {
                if ((this.RedevanceAnnuellePayeeField.Equals(value) != true)) {
                    this.RedevanceAnnuellePayeeField = value;
                    this.RaisePropertyChanged("RedevanceAnnuellePayee");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public bool InvestissementMKG {
            get {
                return this.InvestissementMKGField;
            }
            set {
                if ((this.InvestissementMKGField.Equals(value) != true)) {
                    this.InvestissementMKGField = value;
                    this.RaisePropertyChanged("InvestissementMKG");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public bool InvestissementFormation {
            get {
                return this.InvestissementFormationField;
            }
            set {
                if ((this.InvestissementFormationField.Equals(value) != true)) {
                    this.InvestissementFormationField = value;
                    this.RaisePropertyChanged("InvestissementFormation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public System.Nullable<bool> EligibleHotLine {
            get {
                return this.EligibleHotLineField;
            }
            set {
                if ((this.EligibleHotLineField.Equals(value) != true)) {
                    this.EligibleHotLineField = value;
                    this.RaisePropertyChanged("EligibleHotLine");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<System.DateTime> DateDebutAgrement {
            get {
                return this.DateDebutAgrementField;
            }
            set {
                if ((this.DateDebutAgrementField.Equals(value) != true)) {
                    this.DateDebutAgrementField = value;
                    this.RaisePropertyChanged("DateDebutAgrement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public System.Nullable<System.DateTime> DateFinAgrement {
            get {
                return this.DateFinAgrementField;
            }
            set {
                if ((this.DateFinAgrementField.Equals(value) != true)) {
                    this.DateFinAgrementField = value;
                    this.RaisePropertyChanged("DateFinAgrement");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public MTypePartenariat Partenariat {
            get {
                return this.PartenariatField;
            }
            set {
                if ((object.ReferenceEquals(this.PartenariatField, value) != true)) {
                    this.PartenariatField = value;
                    this.RaisePropertyChanged("Partenariat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public System.Nullable<long> Partenariat_PivotId {
            get {
                return this.Partenariat_PivotIdField;
            }
            set {
                if ((this.Partenariat_PivotIdField.Equals(value) != true)) {
                    this.Partenariat_PivotIdField = value;
                    this.RaisePropertyChanged("Partenariat_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public long PartenaireAssosocie_PivotId {
            get {
                return this.PartenaireAssosocie_PivotIdField;
            }
            set {
                if ((this.PartenaireAssosocie_PivotIdField.Equals(value) != true)) {
                    this.PartenaireAssosocie_PivotIdField = value;
                    this.RaisePropertyChanged("PartenaireAssosocie_PivotId");
                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiersTranscoRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Sage.Eb.SolviVan.MCommerceSoap.MTiersTransco))]
    public class MTiersTranscoRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeClientIsisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SourceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long Tiers_PivotIdField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeTiers {
            get {
                return this.CodeTiersField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersField, value) != true)) {
                    this.CodeTiersField = value;
                    this.RaisePropertyChanged("CodeTiers");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public string CodeClientIsis {
            get {
                return this.CodeClientIsisField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeClientIsisField, value) != true)) {
                    this.CodeClientIsisField = value;
                    this.RaisePropertyChanged("CodeClientIsis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public string Source {
            get {
                return this.SourceField;
            }
            set {
                if ((object.ReferenceEquals(this.SourceField, value) != true)) {
                    this.SourceField = value;
                    this.RaisePropertyChanged("Source");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public long Tiers_PivotId {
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
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiersTransco", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MTiersTransco : MTiersTranscoRoot {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers TiersField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public MTiers Tiers {
            get {
                return this.TiersField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersField, value) != true)) {
                    this.TiersField = value;
                    this.RaisePropertyChanged("Tiers");
                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiersRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Sage.Eb.SolviVan.MCommerceSoap.MTiers))]
    public class MTiersRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersIsisField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersCielField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string EtatField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NomCommercialField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string RaisonSocialeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeTiers TypeTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TelephonePrincipalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string EmailField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private SecteurActivite SecteurActiviteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutTiers StatutTiersField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private NaturePartenaire NaturePartenaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutPartenaire StatutPartenaireField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SiretField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NafField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TrancheEffectif EffectifField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsAncientClientField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TiersProductionValue TiersProductionValueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private DefautTiersValue DefautTiersValueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> InterlocuteurPrincipal_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<double> EnCoursCalculeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private TypeTiersExpertComptable TypeTiersECField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AffiliationExpertComptable AffiliationECField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TrancheEffectifCameleonField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SecteurActiviteCameleonField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AffiliationCameleonField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SepaRUMField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutMandat StatutMandatField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateDernierAchatField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<float> PrimeFideliteField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> ActifCRMField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeTiers {
            get {
                return this.CodeTiersField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersField, value) != true)) {
                    this.CodeTiersField = value;
                    this.RaisePropertyChanged("CodeTiers");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeTiersIsis {
            get {
                return this.CodeTiersIsisField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersIsisField, value) != true)) {
                    this.CodeTiersIsisField = value;
                    this.RaisePropertyChanged("CodeTiersIsis");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public string CodeTiersCiel {
            get {
                return this.CodeTiersCielField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeTiersCielField, value) != true)) {
                    this.CodeTiersCielField = value;
                    this.RaisePropertyChanged("CodeTiersCiel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string Etat {
            get {
                return this.EtatField;
            }
            set {
                if ((object.ReferenceEquals(this.EtatField, value) != true)) {
                    this.EtatField = value;
                    this.RaisePropertyChanged("Etat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string NomCommercial {
            get {
                return this.NomCommercialField;
            }
            set {
                if ((object.ReferenceEquals(this.NomCommercialField, value) != true)) {
                    this.NomCommercialField = value;
                    this.RaisePropertyChanged("NomCommercial");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string RaisonSociale {
            get {
                return this.RaisonSocialeField;
            }
            set {
                if ((object.ReferenceEquals(this.RaisonSocialeField, value) != true)) {
                    this.RaisonSocialeField = value;
                    this.RaisePropertyChanged("RaisonSociale");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public TypeTiers TypeTiers {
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string TelephonePrincipal {
            get {
                return this.TelephonePrincipalField;
            }
            set {
                if ((object.ReferenceEquals(this.TelephonePrincipalField, value) != true)) {
                    this.TelephonePrincipalField = value;
                    this.RaisePropertyChanged("TelephonePrincipal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public SecteurActivite SecteurActivite {
            get {
                return this.SecteurActiviteField;
            }
            set {
                if ((this.SecteurActiviteField.Equals(value) != true)) {
                    this.SecteurActiviteField = value;
                    this.RaisePropertyChanged("SecteurActivite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public StatutTiers StatutTiers {
            get {
                return this.StatutTiersField;
            }
            set {
                if ((this.StatutTiersField.Equals(value) != true)) {
                    this.StatutTiersField = value;
                    this.RaisePropertyChanged("StatutTiers");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public NaturePartenaire NaturePartenaire {
            get {
                return this.NaturePartenaireField;
            }
            set {
                if ((this.NaturePartenaireField.Equals(value) != true)) {
                    this.NaturePartenaireField = value;
                    this.RaisePropertyChanged("NaturePartenaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public StatutPartenaire StatutPartenaire {
            get {
                return this.StatutPartenaireField;
            }
            set {
                if ((this.StatutPartenaireField.Equals(value) != true)) {
                    this.StatutPartenaireField = value;
                    this.RaisePropertyChanged("StatutPartenaire");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=13)]
        public string Siret {
            get {
                return this.SiretField;
            }
            set {
                if ((object.ReferenceEquals(this.SiretField, value) != true)) {
                    this.SiretField = value;
                    this.RaisePropertyChanged("Siret");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=14)]
        public string Naf {
            get {
                return this.NafField;
            }
            set {
                if ((object.ReferenceEquals(this.NafField, value) != true)) {
                    this.NafField = value;
                    this.RaisePropertyChanged("Naf");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=15)]
        public TrancheEffectif Effectif {
            get {
                return this.EffectifField;
            }
            set {
                if ((this.EffectifField.Equals(value) != true)) {
                    this.EffectifField = value;
                    this.RaisePropertyChanged("Effectif");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=16)]
        public bool IsAncientClient {
            get {
                return this.IsAncientClientField;
            }
            set {
                if ((this.IsAncientClientField.Equals(value) != true)) {
                    this.IsAncientClientField = value;
                    this.RaisePropertyChanged("IsAncientClient");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=17)]
        public TiersProductionValue TiersProductionValue {
            get {
                return this.TiersProductionValueField;
            }
            set {
                if ((object.ReferenceEquals(this.TiersProductionValueField, value) != true)) {
                    this.TiersProductionValueField = value;
                    this.RaisePropertyChanged("TiersProductionValue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=18)]
        public DefautTiersValue DefautTiersValue {
            get {
                return this.DefautTiersValueField;
            }
            set {
                if ((object.ReferenceEquals(this.DefautTiersValueField, value) != true)) {
                    this.DefautTiersValueField = value;
                    this.RaisePropertyChanged("DefautTiersValue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=19)]
        public System.Nullable<long> InterlocuteurPrincipal_PivotId {
            get {
                return this.InterlocuteurPrincipal_PivotIdField;
            }
            set {
                if ((this.InterlocuteurPrincipal_PivotIdField.Equals(value) != true)) {
                    this.InterlocuteurPrincipal_PivotIdField = value;
                    this.RaisePropertyChanged("InterlocuteurPrincipal_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=20)]
        public System.Nullable<double> EnCoursCalcule {
            get {
                return this.EnCoursCalculeField;
            }
            set {
                if ((this.EnCoursCalculeField.Equals(value) != true)) {
                    this.EnCoursCalculeField = value;
                    this.RaisePropertyChanged("EnCoursCalcule");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=21)]
        public TypeTiersExpertComptable TypeTiersEC {
            get {
                return this.TypeTiersECField;
            }
            set {
                if ((this.TypeTiersECField.Equals(value) != true)) {
                    this.TypeTiersECField = value;
                    this.RaisePropertyChanged("TypeTiersEC");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=22)]
        public AffiliationExpertComptable AffiliationEC {
            get {
                return this.AffiliationECField;
            }
            set {
                if ((this.AffiliationECField.Equals(value) != true)) {
                    this.AffiliationECField = value;
                    this.RaisePropertyChanged("AffiliationEC");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=23)]
        public string TrancheEffectifCameleon {
            get {
                return this.TrancheEffectifCameleonField;
            }
            set {
                if ((object.ReferenceEquals(this.TrancheEffectifCameleonField, value) != true)) {
                    this.TrancheEffectifCameleonField = value;
                    this.RaisePropertyChanged("TrancheEffectifCameleon");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=24)]
        public string SecteurActiviteCameleon {
            get {
                return this.SecteurActiviteCameleonField;
            }
            set {
                if ((object.ReferenceEquals(this.SecteurActiviteCameleonField, value) != true)) {
                    this.SecteurActiviteCameleonField = value;
                    this.RaisePropertyChanged("SecteurActiviteCameleon");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=25)]
        public string AffiliationCameleon {
            get {
                return this.AffiliationCameleonField;
            }
            set {
                if ((object.ReferenceEquals(this.AffiliationCameleonField, value) != true)) {
                    this.AffiliationCameleonField = value;
                    this.RaisePropertyChanged("AffiliationCameleon");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=26)]
        public string SepaRUM {
            get {
                return this.SepaRUMField;
            }
            set {
                if ((object.ReferenceEquals(this.SepaRUMField, value) != true)) {
                    this.SepaRUMField = value;
                    this.RaisePropertyChanged("SepaRUM");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=27)]
        public StatutMandat StatutMandat {
            get {
                return this.StatutMandatField;
            }
            set {
                if ((this.StatutMandatField.Equals(value) != true)) {
                    this.StatutMandatField = value;
                    this.RaisePropertyChanged("StatutMandat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=28)]
        public System.Nullable<System.DateTime> DateDernierAchat {
            get {
                return this.DateDernierAchatField;
            }
            set {
                if ((this.DateDernierAchatField.Equals(value) != true)) {
                    this.DateDernierAchatField = value;
                    this.RaisePropertyChanged("DateDernierAchat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=29)]
        public System.Nullable<float> PrimeFidelite {
            get {
                return this.PrimeFideliteField;
            }
            set {
                if ((this.PrimeFideliteField.Equals(value) != true)) {
                    this.PrimeFideliteField = value;
                    this.RaisePropertyChanged("PrimeFidelite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=30)]
        public System.Nullable<bool> ActifCRM {
            get {
                return this.ActifCRMField;
            }
            set {
                if ((this.ActifCRMField.Equals(value) != true)) {
                    this.ActifCRMField = value;
                    this.RaisePropertyChanged("ActifCRM");
                }
            }
        }
    }
}
