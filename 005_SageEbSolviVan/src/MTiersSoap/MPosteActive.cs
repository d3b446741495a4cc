namespace Sage.Eb.SolviVan.MTiersSoap
{
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="MPosteActive", Namespace="http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
    public class MPosteActive : _BaseTiers {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MachineIDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ClefActivationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime DateDerniereModificationField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long? LigneParc_PivotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool? EtatField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string VersionInstalleField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MLigneParc LigneParcField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string MachineID {
            get {
                return this.MachineIDField;
            }
            set {
                if ((object.ReferenceEquals(this.MachineIDField, value) != true)) {
                    this.MachineIDField = value;
                    this.RaisePropertyChanged("MachineID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public string ClefActivation {
            get {
                return this.ClefActivationField;
            }
            set {
                if ((object.ReferenceEquals(this.ClefActivationField, value) != true)) {
                    this.ClefActivationField = value;
                    this.RaisePropertyChanged("ClefActivation");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
        public System.DateTime DateDerniereModification {
            get {
                return this.DateDerniereModificationField;
            }
            set {
                if ((this.DateDerniereModificationField.Equals(value) != true)) {
                    this.DateDerniereModificationField = value;
                    this.RaisePropertyChanged("DateDerniereModification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public long? LigneParc_PivotId {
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
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public bool? Etat {
            get {
                return this.EtatField;
            }
            set {
                if ((this.EtatField.Equals(value) != true)) {
                    this.EtatField = value;
                    this.RaisePropertyChanged("Etat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public string VersionInstalle {
            get {
                return this.VersionInstalleField;
            }
            set {
                if ((object.ReferenceEquals(this.VersionInstalleField, value) != true)) {
                    this.VersionInstalleField = value;
                    this.RaisePropertyChanged("VersionInstalle");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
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
