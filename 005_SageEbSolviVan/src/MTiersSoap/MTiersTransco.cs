namespace Sage.Eb.SolviVan.MTiersSoap
{
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiersTranscoRoot", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MTiersTransco))]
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

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MTiersTransco", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MTiersTransco : MTiersTranscoRoot
    {
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers TiersField;

        [System.Runtime.Serialization.DataMemberAttribute()]
        public MTiers Tiers
        {
            get
            {
                return this.TiersField;
            }
            set
            {
                if ((object.ReferenceEquals(this.TiersField, value) != true))
                {
                    this.TiersField = value;
                    this.RaisePropertyChanged("Tiers");
                }
            }
        }
    }
}
