namespace Sage.Eb.SolviVan.MTiersSoap
{
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MNumeroSerie", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MNumeroSerie : _BaseTiers
    {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NumeroDeSerieField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeSecretPOSAField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private StatutNumeroSerie StatutNumeroDeSerieField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime DateDerniereModificationField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<long> LigneParc_PivotIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MLigneParc LigneParcField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NumeroDeSerie
        {
            get
            {
                return this.NumeroDeSerieField;
            }
            set
            {
                if ((object.ReferenceEquals(this.NumeroDeSerieField, value) != true))
                {
                    this.NumeroDeSerieField = value;
                    this.RaisePropertyChanged("NumeroDeSerie");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public string CodeSecretPOSA
        {
            get
            {
                return this.CodeSecretPOSAField;
            }
            set
            {
                if ((object.ReferenceEquals(this.CodeSecretPOSAField, value) != true))
                {
                    this.CodeSecretPOSAField = value;
                    this.RaisePropertyChanged("CodeSecretPOSA");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public StatutNumeroSerie StatutNumeroDeSerie
        {
            get
            {
                return this.StatutNumeroDeSerieField;
            }
            set
            {
                if ((this.StatutNumeroDeSerieField.Equals(value) != true))
                {
                    this.StatutNumeroDeSerieField = value;
                    this.RaisePropertyChanged("StatutNumeroDeSerie");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public System.DateTime DateDerniereModification
        {
            get
            {
                return this.DateDerniereModificationField;
            }
            set
            {
                if ((this.DateDerniereModificationField.Equals(value) != true))
                {
                    this.DateDerniereModificationField = value;
                    this.RaisePropertyChanged("DateDerniereModification");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Nullable<long> LigneParc_PivotId
        {
            get
            {
                return this.LigneParc_PivotIdField;
            }
            set
            {
                if ((this.LigneParc_PivotIdField.Equals(value) != true))
                {
                    this.LigneParc_PivotIdField = value;
                    this.RaisePropertyChanged("LigneParc_PivotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public MLigneParc LigneParc
        {
            get
            {
                return this.LigneParcField;
            }
            set
            {
                if ((object.ReferenceEquals(this.LigneParcField, value) != true))
                {
                    this.LigneParcField = value;
                    this.RaisePropertyChanged("LigneParc");
                }
            }
        }
    }
}
