namespace Sage.Eb.SolviVan.MCommerceSoap {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteurRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MInterlocuteur))]
    public class MInterlocuteurRoot : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private bool IsNPAIField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string MailField;
        
        [System.Runtime.Serialization.OptionalField()]
        private TypeInterlocuteur TypeInterlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private Civilite CiviliteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string PrenomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string NomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string TelephoneFixeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string TelephonePortableField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string TelecopieField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FunctionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string StatusField;
        
        [System.Runtime.Serialization.OptionalField()]
        private RefusLIL RefuteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> Tiers_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsNPAI {
            get {
                return this.IsNPAIField;
            }
            set {
                if ((this.IsNPAIField.Equals(value) != true)) {
                    this.IsNPAIField = value;
                    this.RaisePropertyChanged("IsNPAI");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Mail {
            get {
                return this.MailField;
            }
            set {
                if ((object.ReferenceEquals(this.MailField, value) != true)) {
                    this.MailField = value;
                    this.RaisePropertyChanged("Mail");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeInterlocuteur TypeInterlocuteur {
            get {
                return this.TypeInterlocuteurField;
            }
            set {
                if ((this.TypeInterlocuteurField.Equals(value) != true)) {
                    this.TypeInterlocuteurField = value;
                    this.RaisePropertyChanged("TypeInterlocuteur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public string TelephoneFixe {
            get {
                return this.TelephoneFixeField;
            }
            set {
                if ((object.ReferenceEquals(this.TelephoneFixeField, value) != true)) {
                    this.TelephoneFixeField = value;
                    this.RaisePropertyChanged("TelephoneFixe");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string TelephonePortable {
            get {
                return this.TelephonePortableField;
            }
            set {
                if ((object.ReferenceEquals(this.TelephonePortableField, value) != true)) {
                    this.TelephonePortableField = value;
                    this.RaisePropertyChanged("TelephonePortable");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public string Telecopie {
            get {
                return this.TelecopieField;
            }
            set {
                if ((object.ReferenceEquals(this.TelecopieField, value) != true)) {
                    this.TelecopieField = value;
                    this.RaisePropertyChanged("Telecopie");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public string Function {
            get {
                return this.FunctionField;
            }
            set {
                if ((object.ReferenceEquals(this.FunctionField, value) != true)) {
                    this.FunctionField = value;
                    this.RaisePropertyChanged("Function");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public string Status {
            get {
                return this.StatusField;
            }
            set {
                if ((object.ReferenceEquals(this.StatusField, value) != true)) {
                    this.StatusField = value;
                    this.RaisePropertyChanged("Status");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public RefusLIL Refute {
            get {
                return this.RefuteField;
            }
            set {
                if ((this.RefuteField.Equals(value) != true)) {
                    this.RefuteField = value;
                    this.RaisePropertyChanged("Refute");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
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
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MCompetence", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MCompetence : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private TypeCompetence TypeCompetenceField;
        
        [System.Runtime.Serialization.OptionalField()]
        private NomCompetence NomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private NiveauCompetence NiveauField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DomaineFonctionnel DomaineFonctionnelField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DomaineCommercial DomaineCommercialField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool DiplomeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool CertifieEditeurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private Editeurs EditeursField;
        
        [System.Runtime.Serialization.OptionalField()]
        private LangageProgrammation LangageProgrammationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private StatutCompetence StatutField;
        
        [System.Runtime.Serialization.OptionalField()]
        private int QuantiteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long InterlocuteurConcerne_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeCompetence TypeCompetence {
            get {
                return this.TypeCompetenceField;
            }
            set {
                if ((this.TypeCompetenceField.Equals(value) != true)) {
                    this.TypeCompetenceField = value;
                    this.RaisePropertyChanged("TypeCompetence");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public NomCompetence Nom {
            get {
                return this.NomField;
            }
            set {
                if ((this.NomField.Equals(value) != true)) {
                    this.NomField = value;
                    this.RaisePropertyChanged("Nom");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public NiveauCompetence Niveau {
            get {
                return this.NiveauField;
            }
            set {
                if ((this.NiveauField.Equals(value) != true)) {
                    this.NiveauField = value;
                    this.RaisePropertyChanged("Niveau");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public DomaineFonctionnel DomaineFonctionnel {
            get {
                return this.DomaineFonctionnelField;
            }
            set {
                if ((this.DomaineFonctionnelField.Equals(value) != true)) {
                    this.DomaineFonctionnelField = value;
                    this.RaisePropertyChanged("DomaineFonctionnel");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public DomaineCommercial DomaineCommercial {
            get {
                return this.DomaineCommercialField;
            }
            set {
                if ((this.DomaineCommercialField.Equals(value) != true)) {
                    this.DomaineCommercialField = value;
                    this.RaisePropertyChanged("DomaineCommercial");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public bool Diplome {
            get {
                return this.DiplomeField;
            }
            set {
                if ((this.DiplomeField.Equals(value) != true)) {
                    this.DiplomeField = value;
                    this.RaisePropertyChanged("Diplome");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public bool CertifieEditeur {
            get {
                return this.CertifieEditeurField;
            }
            set {
                if ((this.CertifieEditeurField.Equals(value) != true)) {
                    this.CertifieEditeurField = value;
                    this.RaisePropertyChanged("CertifieEditeur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public Editeurs Editeurs {
            get {
                return this.EditeursField;
            }
            set {
                if ((this.EditeursField.Equals(value) != true)) {
                    this.EditeursField = value;
                    this.RaisePropertyChanged("Editeurs");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public LangageProgrammation LangageProgrammation {
            get {
                return this.LangageProgrammationField;
            }
            set {
                if ((this.LangageProgrammationField.Equals(value) != true)) {
                    this.LangageProgrammationField = value;
                    this.RaisePropertyChanged("LangageProgrammation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public StatutCompetence Statut {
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=10)]
        public int Quantite {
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public long InterlocuteurConcerne_PivotId {
            get {
                return this.InterlocuteurConcerne_PivotIdField;
            }
            set {
                if ((this.InterlocuteurConcerne_PivotIdField.Equals(value) != true)) {
                    this.InterlocuteurConcerne_PivotIdField = value;
                    this.RaisePropertyChanged("InterlocuteurConcerne_PivotId");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MInterlocuteurRole", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MInterlocuteurRole : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteur InterlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long Interlocuteur_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string Role_NameField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long Role_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MRole RoleField;
        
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public long Interlocuteur_PivotId {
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Role_Name {
            get {
                return this.Role_NameField;
            }
            set {
                if ((object.ReferenceEquals(this.Role_NameField, value) != true)) {
                    this.Role_NameField = value;
                    this.RaisePropertyChanged("Role_Name");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public long Role_PivotId {
            get {
                return this.Role_PivotIdField;
            }
            set {
                if ((this.Role_PivotIdField.Equals(value) != true)) {
                    this.Role_PivotIdField = value;
                    this.RaisePropertyChanged("Role_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public MRole Role {
            get {
                return this.RoleField;
            }
            set {
                if ((object.ReferenceEquals(this.RoleField, value) != true)) {
                    this.RoleField = value;
                    this.RaisePropertyChanged("Role");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MRole", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MRole : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string Role_NameField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Role_Name {
            get {
                return this.Role_NameField;
            }
            set {
                if ((object.ReferenceEquals(this.Role_NameField, value) != true)) {
                    this.Role_NameField = value;
                    this.RaisePropertyChanged("Role_Name");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MCertification", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MCertification : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> CertificationValideeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<float> NoteObtenueField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> DateObtentionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<System.DateTime> DateValiditeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CertificationEmiseParField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MInterlocuteur InterlocuteurField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long Interlocuteur_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MTypeCertification TypeCertificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private long TypeCertification_PivotIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<bool> CertificationValidee {
            get {
                return this.CertificationValideeField;
            }
            set {
                if ((this.CertificationValideeField.Equals(value) != true)) {
                    this.CertificationValideeField = value;
                    this.RaisePropertyChanged("CertificationValidee");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<float> NoteObtenue {
            get {
                return this.NoteObtenueField;
            }
            set {
                if ((this.NoteObtenueField.Equals(value) != true)) {
                    this.NoteObtenueField = value;
                    this.RaisePropertyChanged("NoteObtenue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.Nullable<System.DateTime> DateObtention {
            get {
                return this.DateObtentionField;
            }
            set {
                if ((this.DateObtentionField.Equals(value) != true)) {
                    this.DateObtentionField = value;
                    this.RaisePropertyChanged("DateObtention");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public System.Nullable<System.DateTime> DateValidite {
            get {
                return this.DateValiditeField;
            }
            set {
                if ((this.DateValiditeField.Equals(value) != true)) {
                    this.DateValiditeField = value;
                    this.RaisePropertyChanged("DateValidite");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string CertificationEmisePar {
            get {
                return this.CertificationEmiseParField;
            }
            set {
                if ((object.ReferenceEquals(this.CertificationEmiseParField, value) != true)) {
                    this.CertificationEmiseParField = value;
                    this.RaisePropertyChanged("CertificationEmisePar");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public long Interlocuteur_PivotId {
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public MTypeCertification TypeCertification {
            get {
                return this.TypeCertificationField;
            }
            set {
                if ((object.ReferenceEquals(this.TypeCertificationField, value) != true)) {
                    this.TypeCertificationField = value;
                    this.RaisePropertyChanged("TypeCertification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public long TypeCertification_PivotId {
            get {
                return this.TypeCertification_PivotIdField;
            }
            set {
                if ((this.TypeCertification_PivotIdField.Equals(value) != true)) {
                    this.TypeCertification_PivotIdField = value;
                    this.RaisePropertyChanged("TypeCertification_PivotId");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTypeCertification", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MTypeCertification : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string NomCertificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> TypePartenariat_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MTypePartenariat TypePartenariatField;
        
        [System.Runtime.Serialization.OptionalField()]
        private MCertifications CertificationsField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NomCertification {
            get {
                return this.NomCertificationField;
            }
            set {
                if ((object.ReferenceEquals(this.NomCertificationField, value) != true)) {
                    this.NomCertificationField = value;
                    this.RaisePropertyChanged("NomCertification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<long> TypePartenariat_PivotId {
            get {
                return this.TypePartenariat_PivotIdField;
            }
            set {
                if ((this.TypePartenariat_PivotIdField.Equals(value) != true)) {
                    this.TypePartenariat_PivotIdField = value;
                    this.RaisePropertyChanged("TypePartenariat_PivotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public MTypePartenariat TypePartenariat {
            get {
                return this.TypePartenariatField;
            }
            set {
                if ((object.ReferenceEquals(this.TypePartenariatField, value) != true)) {
                    this.TypePartenariatField = value;
                    this.RaisePropertyChanged("TypePartenariat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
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
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTypePartenariat", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MTypePartenariat : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string NomField;
        
        [System.Runtime.Serialization.OptionalField()]
        private StatutTypePartenariat StatutField;
        
        [System.Runtime.Serialization.OptionalField()]
        private TypePartenariatAgrege TypePartenariatAgregeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private CodeBU CodeBUField;
        
        [System.Runtime.Serialization.OptionalField()]
        private int DureeEnMoisField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> EligibleHotLineField;
        
        [System.Runtime.Serialization.OptionalField()]
        private DegrePartenariat DegreField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string Code5CarField;
        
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
        public StatutTypePartenariat Statut {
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypePartenariatAgrege TypePartenariatAgrege {
            get {
                return this.TypePartenariatAgregeField;
            }
            set {
                if ((this.TypePartenariatAgregeField.Equals(value) != true)) {
                    this.TypePartenariatAgregeField = value;
                    this.RaisePropertyChanged("TypePartenariatAgrege");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public CodeBU CodeBU {
            get {
                return this.CodeBUField;
            }
            set {
                if ((this.CodeBUField.Equals(value) != true)) {
                    this.CodeBUField = value;
                    this.RaisePropertyChanged("CodeBU");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public int DureeEnMois {
            get {
                return this.DureeEnMoisField;
            }
            set {
                if ((this.DureeEnMoisField.Equals(value) != true)) {
                    this.DureeEnMoisField = value;
                    this.RaisePropertyChanged("DureeEnMois");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public DegrePartenariat Degre {
            get {
                return this.DegreField;
            }
            set {
                if ((this.DegreField.Equals(value) != true)) {
                    this.DegreField = value;
                    this.RaisePropertyChanged("Degre");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public string Code5Car {
            get {
                return this.Code5CarField;
            }
            set {
                if ((object.ReferenceEquals(this.Code5CarField, value) != true)) {
                    this.Code5CarField = value;
                    this.RaisePropertyChanged("Code5Car");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MIban", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.SerializableAttribute()]
    public class MIban : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalField()]
        private string CodeBanqueField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CodeGuichetField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CompteField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CleField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string DomiciliationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string SepaIBANField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string SepaBICField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<bool> IbanPrincipalField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<long> Tiers_PivotIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string CodeTiersHistoriqueField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeBanque {
            get {
                return this.CodeBanqueField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeBanqueField, value) != true)) {
                    this.CodeBanqueField = value;
                    this.RaisePropertyChanged("CodeBanque");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeGuichet {
            get {
                return this.CodeGuichetField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeGuichetField, value) != true)) {
                    this.CodeGuichetField = value;
                    this.RaisePropertyChanged("CodeGuichet");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Compte {
            get {
                return this.CompteField;
            }
            set {
                if ((object.ReferenceEquals(this.CompteField, value) != true)) {
                    this.CompteField = value;
                    this.RaisePropertyChanged("Compte");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string Cle {
            get {
                return this.CleField;
            }
            set {
                if ((object.ReferenceEquals(this.CleField, value) != true)) {
                    this.CleField = value;
                    this.RaisePropertyChanged("Cle");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string Domiciliation {
            get {
                return this.DomiciliationField;
            }
            set {
                if ((object.ReferenceEquals(this.DomiciliationField, value) != true)) {
                    this.DomiciliationField = value;
                    this.RaisePropertyChanged("Domiciliation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string SepaIBAN {
            get {
                return this.SepaIBANField;
            }
            set {
                if ((object.ReferenceEquals(this.SepaIBANField, value) != true)) {
                    this.SepaIBANField = value;
                    this.RaisePropertyChanged("SepaIBAN");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public string SepaBIC {
            get {
                return this.SepaBICField;
            }
            set {
                if ((object.ReferenceEquals(this.SepaBICField, value) != true)) {
                    this.SepaBICField = value;
                    this.RaisePropertyChanged("SepaBIC");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public System.Nullable<bool> IbanPrincipal {
            get {
                return this.IbanPrincipalField;
            }
            set {
                if ((this.IbanPrincipalField.Equals(value) != true)) {
                    this.IbanPrincipalField = value;
                    this.RaisePropertyChanged("IbanPrincipal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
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
}
