namespace Sage.Eb.SolviVan.MTiersSoap
{
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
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
        private bool? EligibleHotLineField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateDebutAgrementField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DateFinAgrementField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTypePartenariat PartenariatField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long? Partenariat_PivotIdField;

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
        public bool? EligibleHotLine {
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
        public MTypePartenariat Partenariat
        {
            get
            {
                return this.PartenariatField;
            }
            set
            {
                if ((object.ReferenceEquals(this.PartenariatField, value) != true))
                {
                    this.PartenariatField = value;
                    this.RaisePropertyChanged("Partenariat");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=11)]
        public long? Partenariat_PivotId
        {
            get
            {
                return this.Partenariat_PivotIdField;
            }
            set
            {
                if ((this.Partenariat_PivotIdField.Equals(value) != true))
                {
                    this.Partenariat_PivotIdField = value;
                    this.RaisePropertyChanged("Partenariat_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=12)]
        public long PartenaireAssosocie_PivotId
        {
            get
            {
                return this.PartenaireAssosocie_PivotIdField;
            }
            set
            {
                if ((this.PartenaireAssosocie_PivotIdField.Equals(value) != true))
                {
                    this.PartenaireAssosocie_PivotIdField = value;
                    this.RaisePropertyChanged("PartenaireAssosocie_PivotId");
                }
            }
        }
    }
}
