namespace Sage.Eb.SolviVan.MTiersSoap {
    
    
    /// <summary>
    /// Classe représentant un adresse
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MAdresse", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MAdresse : MAdresseRoot {
        
        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteur interlocuteurField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MInterlocuteur Interlocuteur {
            get {
                return this.interlocuteurField;
            }
            set {
                if ((object.ReferenceEquals(this.interlocuteurField, value) != true)) {
                    this.interlocuteurField = value;
                    this.RaisePropertyChanged("Interlocuteur");
                }
            }
        }
    }
    
    /// <summary>
    /// classe dont hérite MInterlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteurRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MInterlocuteur))]
    public class MInterlocuteurRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private bool isNPAIField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string mailField;
        
        [System.Runtime.Serialization.OptionalField()]
        private TypeInterlocuteur typeInterlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private Civilite civiliteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string prenomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string nomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string telephoneFixeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string telephonePortableField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string telecopieField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string functionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string statusField;
        
        [System.Runtime.Serialization.OptionalField()]
        private RefusLIL refuteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> tiers_PivotIdField;
        
        /// <summary>
        /// Flag indiquant si un courrier sur adresse postale est revenu non délivrable
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsNPAI {
            get {
                return this.isNPAIField;
            }
            set {
                if ((this.isNPAIField.Equals(value) != true)) {
                    this.isNPAIField = value;
                    this.RaisePropertyChanged("IsNPAI");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Mail {
            get {
                return this.mailField;
            }
            set {
                if ((object.ReferenceEquals(this.mailField, value) != true)) {
                    this.mailField = value;
                    this.RaisePropertyChanged("Mail");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeInterlocuteur TypeInterlocuteur {
            get {
                return this.typeInterlocuteurField;
            }
            set {
                if ((this.typeInterlocuteurField.Equals(value) != true)) {
                    this.typeInterlocuteurField = value;
                    this.RaisePropertyChanged("TypeInterlocuteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public Civilite Civilite {
            get {
                return this.civiliteField;
            }
            set {
                if ((this.civiliteField.Equals(value) != true)) {
                    this.civiliteField = value;
                    this.RaisePropertyChanged("Civilite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string Prenom {
            get {
                return this.prenomField;
            }
            set {
                if ((object.ReferenceEquals(this.prenomField, value) != true)) {
                    this.prenomField = value;
                    this.RaisePropertyChanged("Prenom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string Nom {
            get {
                return this.nomField;
            }
            set {
                if ((object.ReferenceEquals(this.nomField, value) != true)) {
                    this.nomField = value;
                    this.RaisePropertyChanged("Nom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public string TelephoneFixe {
            get {
                return this.telephoneFixeField;
            }
            set {
                if ((object.ReferenceEquals(this.telephoneFixeField, value) != true)) {
                    this.telephoneFixeField = value;
                    this.RaisePropertyChanged("TelephoneFixe");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string TelephonePortable {
            get {
                return this.telephonePortableField;
            }
            set {
                if ((object.ReferenceEquals(this.telephonePortableField, value) != true)) {
                    this.telephonePortableField = value;
                    this.RaisePropertyChanged("TelephonePortable");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public string Telecopie {
            get {
                return this.telecopieField;
            }
            set {
                if ((object.ReferenceEquals(this.telecopieField, value) != true)) {
                    this.telecopieField = value;
                    this.RaisePropertyChanged("Telecopie");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public string Function {
            get {
                return this.functionField;
            }
            set {
                if ((object.ReferenceEquals(this.functionField, value) != true)) {
                    this.functionField = value;
                    this.RaisePropertyChanged("Function");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public string Status {
            get {
                return this.statusField;
            }
            set {
                if ((object.ReferenceEquals(this.statusField, value) != true)) {
                    this.statusField = value;
                    this.RaisePropertyChanged("Status");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public RefusLIL Refute {
            get {
                return this.refuteField;
            }
            set {
                if ((this.refuteField.Equals(value) != true)) {
                    this.refuteField = value;
                    this.RaisePropertyChanged("Refute");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public System.Nullable<long> Tiers_PivotId {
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
    }
    
    /// <summary>
    /// Représente un interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteur", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MInterlocuteur : MInterlocuteurRoot {
        
        [System.Runtime.Serialization.OptionalField()]
        private MAdresses adressesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MCompetences competencesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string rolesField;

        [System.Runtime.Serialization.OptionalField()]
        private string listRefProduitsCertifiesField;

        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteurRoles interlocuteurRolesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MCertifications certificationsField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> solviVanField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string codeTiersHistoriquewField;

        [System.Runtime.Serialization.OptionalField()]
        private string idSSOField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public MAdresses Adresses {
            get {
                return this.adressesField;
            }
            set {
                if ((object.ReferenceEquals(this.adressesField, value) != true)) {
                    this.adressesField = value;
                    this.RaisePropertyChanged("Adresses");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MCompetences Competences {
            get {
                return this.competencesField;
            }
            set {
                if ((object.ReferenceEquals(this.competencesField, value) != true)) {
                    this.competencesField = value;
                    this.RaisePropertyChanged("Competences");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Roles {
            get {
                return this.rolesField;
            }
            set {
                if ((object.ReferenceEquals(this.rolesField, value) != true)) {
                    this.rolesField = value;
                    this.RaisePropertyChanged("Roles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string ListRefProduitsCertifies {
            get {
                return this.listRefProduitsCertifiesField;
            }
            set {
                if ((object.ReferenceEquals(this.listRefProduitsCertifiesField, value) != true)) {
                    this.listRefProduitsCertifiesField = value;
                    this.RaisePropertyChanged("ListRefProduitsCertifies");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public MInterlocuteurRoles InterlocuteurRoles {
            get {
                return this.interlocuteurRolesField;
            }
            set {
                if ((object.ReferenceEquals(this.interlocuteurRolesField, value) != true)) {
                    this.interlocuteurRolesField = value;
                    this.RaisePropertyChanged("InterlocuteurRoles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MCertifications Certifications {
            get {
                return this.certificationsField;
            }
            set {
                if ((object.ReferenceEquals(this.certificationsField, value) != true)) {
                    this.certificationsField = value;
                    this.RaisePropertyChanged("Certifications");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public System.Nullable<bool> SolviVan {
            get {
                return this.solviVanField;
            }
            set {
                if ((this.solviVanField.Equals(value) != true)) {
                    this.solviVanField = value;
                    this.RaisePropertyChanged("SolviVan");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string CodeTiersHistorique {
            get {
                return this.codeTiersHistoriquewField;
            }
            set {
                if ((object.ReferenceEquals(this.codeTiersHistoriquewField, value) != true)) {
                    this.codeTiersHistoriquewField = value;
                    this.RaisePropertyChanged("CodeTiersHistorique");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public string IdSSO {
            get {
                return this.idSSOField;
            }
            set {
                if ((object.ReferenceEquals(this.idSSOField, value) != true)) {
                    this.idSSOField = value;
                    this.RaisePropertyChanged("IdSSO");
                }
            }
        }
    }
    
    /// <summary>
    /// Représente une compétence de type commercial ou technicien pour la liste des compétences et certification d’un interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MCompetence", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MCompetence : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private TypeCompetence typeCompetenceField;
        
        [System.Runtime.Serialization.OptionalField()]
        private NomCompetence nomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private NiveauCompetence niveauField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DomaineFonctionnel domaineFonctionnelField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DomaineCommercial domaineCommercialField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool diplomeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool certifieEditeurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private Editeurs editeursField;
        
        [System.Runtime.Serialization.OptionalField()]
        private LangageProgrammation langageProgrammationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private StatutCompetence statutField;
        
        [System.Runtime.Serialization.OptionalField()]
        private int quantiteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long interlocuteurConcerne_PivotIdField;
        
        /// <summary>
        /// Le type de compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeCompetence TypeCompetence {
            get {
                return this.typeCompetenceField;
            }
            set {
                if ((this.typeCompetenceField.Equals(value) != true)) {
                    this.typeCompetenceField = value;
                    this.RaisePropertyChanged("TypeCompetence");
                }
            }
        }
        
        /// <summary>
        /// Le nom de la compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public NomCompetence Nom {
            get {
                return this.nomField;
            }
            set {
                if ((this.nomField.Equals(value) != true)) {
                    this.nomField = value;
                    this.RaisePropertyChanged("Nom");
                }
            }
        }
        
        /// <summary>
        /// Le niveau de la compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public NiveauCompetence Niveau {
            get {
                return this.niveauField;
            }
            set {
                if ((this.niveauField.Equals(value) != true)) {
                    this.niveauField = value;
                    this.RaisePropertyChanged("Niveau");
                }
            }
        }
        
        /// <summary>
        /// Le domaine fonctionnelconcerné par la compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public DomaineFonctionnel DomaineFonctionnel {
            get {
                return this.domaineFonctionnelField;
            }
            set {
                if ((this.domaineFonctionnelField.Equals(value) != true)) {
                    this.domaineFonctionnelField = value;
                    this.RaisePropertyChanged("DomaineFonctionnel");
                }
            }
        }
        
        /// <summary>
        /// Le domaine commercial concerné par la compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public DomaineCommercial DomaineCommercial {
            get {
                return this.domaineCommercialField;
            }
            set {
                if ((this.domaineCommercialField.Equals(value) != true)) {
                    this.domaineCommercialField = value;
                    this.RaisePropertyChanged("DomaineCommercial");
                }
            }
        }
        
        /// <summary>
        /// Flag indiquant si l’interlocuteur a obtenu un diplôme équivalent
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public bool Diplome {
            get {
                return this.diplomeField;
            }
            set {
                if ((this.diplomeField.Equals(value) != true)) {
                    this.diplomeField = value;
                    this.RaisePropertyChanged("Diplome");
                }
            }
        }
        
        /// <summary>
        /// Flag indiquant s’il est certifié par l’éditeur
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public bool CertifieEditeur {
            get {
                return this.certifieEditeurField;
            }
            set {
                if ((this.certifieEditeurField.Equals(value) != true)) {
                    this.certifieEditeurField = value;
                    this.RaisePropertyChanged("CertifieEditeur");
                }
            }
        }
        
        /// <summary>
        /// Enumère l’ensemble des éditeurs supportés par Sage
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public Editeurs Editeurs {
            get {
                return this.editeursField;
            }
            set {
                if ((this.editeursField.Equals(value) != true)) {
                    this.editeursField = value;
                    this.RaisePropertyChanged("Editeurs");
                }
            }
        }
        
        /// <summary>
        /// Enumère l’ensemble des langages de programmation pouvant faire l’objet d’une compétence chez Sage
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public LangageProgrammation LangageProgrammation {
            get {
                return this.langageProgrammationField;
            }
            set {
                if ((this.langageProgrammationField.Equals(value) != true)) {
                    this.langageProgrammationField = value;
                    this.RaisePropertyChanged("LangageProgrammation");
                }
            }
        }
        
        /// <summary>
        /// Flag indiquant le statut actuel d’un commercial vis-à-vis de sa compétence commerciale.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public StatutCompetence Statut {
            get {
                return this.statutField;
            }
            set {
                if ((this.statutField.Equals(value) != true)) {
                    this.statutField = value;
                    this.RaisePropertyChanged("Statut");
                }
            }
        }
        
        /// <summary>
        /// Le nombre de personnes certifiées pour le poste occupé.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public int Quantite {
            get {
                return this.quantiteField;
            }
            set {
                if ((this.quantiteField.Equals(value) != true)) {
                    this.quantiteField = value;
                    this.RaisePropertyChanged("Quantite");
                }
            }
        }
        
        /// <summary>
        /// Identifiant de l’interlocuteur associé pour le suivi de la compétence
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public long InterlocuteurConcerne_PivotId {
            get {
                return this.interlocuteurConcerne_PivotIdField;
            }
            set {
                if ((this.interlocuteurConcerne_PivotIdField.Equals(value) != true)) {
                    this.interlocuteurConcerne_PivotIdField = value;
                    this.RaisePropertyChanged("InterlocuteurConcerne_PivotId");
                }
            }
        }
    }
    
    /// <summary>
    /// Représente le role dont a hérité l'interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteurRole", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MInterlocuteurRole : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteur interlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long interlocuteur_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string role_NameField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long role_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MRole roleField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MInterlocuteur Interlocuteur {
            get {
                return this.interlocuteurField;
            }
            set {
                if ((object.ReferenceEquals(this.interlocuteurField, value) != true)) {
                    this.interlocuteurField = value;
                    this.RaisePropertyChanged("Interlocuteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public long Interlocuteur_PivotId {
            get {
                return this.interlocuteur_PivotIdField;
            }
            set {
                if ((this.interlocuteur_PivotIdField.Equals(value) != true)) {
                    this.interlocuteur_PivotIdField = value;
                    this.RaisePropertyChanged("Interlocuteur_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Role_Name {
            get {
                return this.role_NameField;
            }
            set {
                if ((object.ReferenceEquals(this.role_NameField, value) != true)) {
                    this.role_NameField = value;
                    this.RaisePropertyChanged("Role_Name");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public long Role_PivotId {
            get {
                return this.role_PivotIdField;
            }
            set {
                if ((this.role_PivotIdField.Equals(value) != true)) {
                    this.role_PivotIdField = value;
                    this.RaisePropertyChanged("Role_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public MRole Role {
            get {
                return this.roleField;
            }
            set {
                if ((object.ReferenceEquals(this.roleField, value) != true)) {
                    this.roleField = value;
                    this.RaisePropertyChanged("Role");
                }
            }
        }
    }
    
    /// <summary>
    /// Role d'un interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MRole", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MRole : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string role_NameField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Role_Name {
            get {
                return this.role_NameField;
            }
            set {
                if ((object.ReferenceEquals(this.role_NameField, value) != true)) {
                    this.role_NameField = value;
                    this.RaisePropertyChanged("Role_Name");
                }
            }
        }
    }
    
    /// <summary>
    /// Certification d'un interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MCertification", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MCertification : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> certificationValideeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<float> noteObtenueField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> dateObtentionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> dateValiditeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string certificationEmiseParField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteur interlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long interlocuteur_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MTypeCertification typeCertificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long typeCertification_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<bool> CertificationValidee {
            get {
                return this.certificationValideeField;
            }
            set {
                if ((this.certificationValideeField.Equals(value) != true)) {
                    this.certificationValideeField = value;
                    this.RaisePropertyChanged("CertificationValidee");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<float> NoteObtenue {
            get {
                return this.noteObtenueField;
            }
            set {
                if ((this.noteObtenueField.Equals(value) != true)) {
                    this.noteObtenueField = value;
                    this.RaisePropertyChanged("NoteObtenue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.Nullable<System.DateTime> DateObtention {
            get {
                return this.dateObtentionField;
            }
            set {
                if ((this.dateObtentionField.Equals(value) != true)) {
                    this.dateObtentionField = value;
                    this.RaisePropertyChanged("DateObtention");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public System.Nullable<System.DateTime> DateValidite {
            get {
                return this.dateValiditeField;
            }
            set {
                if ((this.dateValiditeField.Equals(value) != true)) {
                    this.dateValiditeField = value;
                    this.RaisePropertyChanged("DateValidite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string CertificationEmisePar {
            get {
                return this.certificationEmiseParField;
            }
            set {
                if ((object.ReferenceEquals(this.certificationEmiseParField, value) != true)) {
                    this.certificationEmiseParField = value;
                    this.RaisePropertyChanged("CertificationEmisePar");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MInterlocuteur Interlocuteur {
            get {
                return this.interlocuteurField;
            }
            set {
                if ((object.ReferenceEquals(this.interlocuteurField, value) != true)) {
                    this.interlocuteurField = value;
                    this.RaisePropertyChanged("Interlocuteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public long Interlocuteur_PivotId {
            get {
                return this.interlocuteur_PivotIdField;
            }
            set {
                if ((this.interlocuteur_PivotIdField.Equals(value) != true)) {
                    this.interlocuteur_PivotIdField = value;
                    this.RaisePropertyChanged("Interlocuteur_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public MTypeCertification TypeCertification {
            get {
                return this.typeCertificationField;
            }
            set {
                if ((object.ReferenceEquals(this.typeCertificationField, value) != true)) {
                    this.typeCertificationField = value;
                    this.RaisePropertyChanged("TypeCertification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public long TypeCertification_PivotId {
            get {
                return this.typeCertification_PivotIdField;
            }
            set {
                if ((this.typeCertification_PivotIdField.Equals(value) != true)) {
                    this.typeCertification_PivotIdField = value;
                    this.RaisePropertyChanged("TypeCertification_PivotId");
                }
            }
        }
    }
    
    /// <summary>
    /// Type Certification d'un interlocuteur
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTypeCertification", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MTypeCertification : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string nomCertificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> typePartenariat_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MTypePartenariat typePartenariatField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MCertifications certificationsField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NomCertification {
            get {
                return this.nomCertificationField;
            }
            set {
                if ((object.ReferenceEquals(this.nomCertificationField, value) != true)) {
                    this.nomCertificationField = value;
                    this.RaisePropertyChanged("NomCertification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<long> TypePartenariat_PivotId {
            get {
                return this.typePartenariat_PivotIdField;
            }
            set {
                if ((this.typePartenariat_PivotIdField.Equals(value) != true)) {
                    this.typePartenariat_PivotIdField = value;
                    this.RaisePropertyChanged("TypePartenariat_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public MTypePartenariat TypePartenariat {
            get {
                return this.typePartenariatField;
            }
            set {
                if ((object.ReferenceEquals(this.typePartenariatField, value) != true)) {
                    this.typePartenariatField = value;
                    this.RaisePropertyChanged("TypePartenariat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public MCertifications Certifications {
            get {
                return this.certificationsField;
            }
            set {
                if ((object.ReferenceEquals(this.certificationsField, value) != true)) {
                    this.certificationsField = value;
                    this.RaisePropertyChanged("Certifications");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTypePartenariat", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MTypePartenariat : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string nomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private StatutTypePartenariat statutField;
        
        [System.Runtime.Serialization.OptionalField()]
        private TypePartenariatAgrege typePartenariatAgregeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private CodeBU codeBUField;
        
        [System.Runtime.Serialization.OptionalField()]
        private int dureeEnMoisField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> eligibleHotLineField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DegrePartenariat degreField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string code5CarField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Nom {
            get {
                return this.nomField;
            }
            set {
                if ((object.ReferenceEquals(this.nomField, value) != true)) {
                    this.nomField = value;
                    this.RaisePropertyChanged("Nom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public StatutTypePartenariat Statut {
            get {
                return this.statutField;
            }
            set {
                if ((this.statutField.Equals(value) != true)) {
                    this.statutField = value;
                    this.RaisePropertyChanged("Statut");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypePartenariatAgrege TypePartenariatAgrege {
            get {
                return this.typePartenariatAgregeField;
            }
            set {
                if ((this.typePartenariatAgregeField.Equals(value) != true)) {
                    this.typePartenariatAgregeField = value;
                    this.RaisePropertyChanged("TypePartenariatAgrege");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public CodeBU CodeBU {
            get {
                return this.codeBUField;
            }
            set {
                if ((this.codeBUField.Equals(value) != true)) {
                    this.codeBUField = value;
                    this.RaisePropertyChanged("CodeBU");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public int DureeEnMois {
            get {
                return this.dureeEnMoisField;
            }
            set {
                if ((this.dureeEnMoisField.Equals(value) != true)) {
                    this.dureeEnMoisField = value;
                    this.RaisePropertyChanged("DureeEnMois");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Nullable<bool> EligibleHotLine {
            get {
                return this.eligibleHotLineField;
            }
            set {
                if ((this.eligibleHotLineField.Equals(value) != true)) {
                    this.eligibleHotLineField = value;
                    this.RaisePropertyChanged("EligibleHotLine");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public DegrePartenariat Degre {
            get {
                return this.degreField;
            }
            set {
                if ((this.degreField.Equals(value) != true)) {
                    this.degreField = value;
                    this.RaisePropertyChanged("Degre");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string Code5Car {
            get {
                return this.code5CarField;
            }
            set {
                if ((object.ReferenceEquals(this.code5CarField, value) != true)) {
                    this.code5CarField = value;
                    this.RaisePropertyChanged("Code5Car");
                }
            }
        }
    }
}
