namespace Sage.Eb.SolviVan.MTiersSoap
{
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MIban", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MIban : _BaseTiers
    {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeBanqueField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeGuichetField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CompteField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CleField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DomiciliationField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SepaIBANField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SepaBICField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<bool> IbanPrincipalField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> Tiers_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeTiersHistoriqueField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeBanque
        {
            get
            {
                return this.CodeBanqueField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CodeBanqueField, value) != true))
                {
                    this.CodeBanqueField = value;
                    this.RaisePropertyChanged("CodeBanque");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodeGuichet
        {
            get
            {
                return this.CodeGuichetField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CodeGuichetField, value) != true))
                {
                    this.CodeGuichetField = value;
                    this.RaisePropertyChanged("CodeGuichet");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Compte
        {
            get
            {
                return this.CompteField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CompteField, value) != true))
                {
                    this.CompteField = value;
                    this.RaisePropertyChanged("Compte");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public string Cle
        {
            get
            {
                return this.CleField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CleField, value) != true))
                {
                    this.CleField = value;
                    this.RaisePropertyChanged("Cle");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public string Domiciliation
        {
            get
            {
                return this.DomiciliationField;
            }
            set
            {
                if ((object.ReferenceEquals(this.DomiciliationField, value) != true))
                {
                    this.DomiciliationField = value;
                    this.RaisePropertyChanged("Domiciliation");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string SepaIBAN
        {
            get
            {
                return this.SepaIBANField;
            }
            set
            {
                if ((object.ReferenceEquals(this.SepaIBANField, value) != true))
                {
                    this.SepaIBANField = value;
                    this.RaisePropertyChanged("SepaIBAN");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public string SepaBIC
        {
            get
            {
                return this.SepaBICField;
            }
            set
            {
                if ((object.ReferenceEquals(this.SepaBICField, value) != true))
                {
                    this.SepaBICField = value;
                    this.RaisePropertyChanged("SepaBIC");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public System.Nullable<bool> IbanPrincipal
        {
            get
            {
                return this.IbanPrincipalField;
            }
            set
            {
                if ((this.IbanPrincipalField.Equals(value) != true))
                {
                    this.IbanPrincipalField = value;
                    this.RaisePropertyChanged("IbanPrincipal");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=8)]
        public System.Nullable<long> Tiers_PivotId
        {
            get
            {
                return this.Tiers_PivotIdField;
            }
            set
            {
                if ((this.Tiers_PivotIdField.Equals(value) != true))
                {
                    this.Tiers_PivotIdField = value;
                    this.RaisePropertyChanged("Tiers_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=9)]
        public string CodeTiersHistorique
        {
            get
            {
                return this.CodeTiersHistoriqueField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CodeTiersHistoriqueField, value) != true))
                {
                    this.CodeTiersHistoriqueField = value;
                    this.RaisePropertyChanged("CodeTiersHistorique");
                }
            }
        }
    }
}
