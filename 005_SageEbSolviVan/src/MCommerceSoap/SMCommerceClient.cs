namespace Sage.Eb.SolviVan.MCommerceSoap {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="MCommerceSoap.ISMCommerce")]
    public interface ISMCommerce {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMCommerce/GetPieceByNumPiece", ReplyAction="http://tempuri.org/ISMCommerce/GetPieceByNumPieceResponse")]
        MPiece GetPieceByNumPiece(string numpiece, TypePieceEntity ask);
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class SMCommerceClient : System.ServiceModel.ClientBase<ISMCommerce>, ISMCommerce {
        
        public SMCommerceClient() {
        }
        
        public MPiece GetPieceByNumPiece(string numpiece, TypePieceEntity ask) {
            return base.Channel.GetPieceByNumPiece(numpiece, ask);
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MPiece", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MPiece : _BaseCommerce {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers tiersFactureField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MTiers tiersPayeurField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ligneAdresse1Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ligneAdresse2Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ligneAdresse3Field;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string codePostalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string villeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string paysField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MTiers TiersPayeur {
            get {
                return this.tiersPayeurField;
            }
            set {
                if ((object.ReferenceEquals(this.tiersPayeurField, value) != true)) {
                    this.tiersPayeurField = value;
                    this.RaisePropertyChanged("TiersPayeur");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LigneAdresse1 {
            get {
                return this.ligneAdresse1Field;
            }
            set {
                if ((object.ReferenceEquals(this.ligneAdresse1Field, value) != true)) {
                    this.ligneAdresse1Field = value;
                    this.RaisePropertyChanged("LigneAdresse1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LigneAdresse2 {
            get {
                return this.ligneAdresse2Field;
            }
            set {
                if ((object.ReferenceEquals(this.ligneAdresse2Field, value) != true)) {
                    this.ligneAdresse2Field = value;
                    this.RaisePropertyChanged("LigneAdresse2");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LigneAdresse3 {
            get {
                return this.ligneAdresse3Field;
            }
            set {
                if ((object.ReferenceEquals(this.ligneAdresse3Field, value) != true)) {
                    this.ligneAdresse3Field = value;
                    this.RaisePropertyChanged("LigneAdresse3");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CodePostal {
            get {
                return this.codePostalField;
            }
            set {
                if ((object.ReferenceEquals(this.codePostalField, value) != true)) {
                    this.codePostalField = value;
                    this.RaisePropertyChanged("CodePostal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Ville {
            get {
                return this.villeField;
            }
            set {
                if ((object.ReferenceEquals(this.villeField, value) != true)) {
                    this.villeField = value;
                    this.RaisePropertyChanged("Ville");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Pays {
            get {
                return this.paysField;
            }
            set {
                if ((object.ReferenceEquals(this.paysField, value) != true)) {
                    this.paysField = value;
                    this.RaisePropertyChanged("Pays");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDevisBaseCT7SI7", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MDevisSI7))]
    public class MDevisBaseCT7SI7 : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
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
    [System.Runtime.Serialization.DataContractAttribute(Name="MActivite", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MActivite : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MAvisEcheance", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MAvisEcheance : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MCampagne", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MCampagne : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDemande", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MDemande : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDevisCiel", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MDevisCiel : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MDossierStagiaire", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MDossierStagiaire : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLead : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLigneAvisEcheance", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLigneAvisEcheance : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLigneOpportunite", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLigneOpportunite : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MLignePiece", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MLignePiece : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MOpportunite", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MOpportunite : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MSeance", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MSeance : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MSession", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MSession : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MSite", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MSite : _BaseCommerce {
        
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MSuiviConsommation", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    [System.SerializableAttribute()]
    public class MSuiviConsommation : _BaseCommerce {
        
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="EcheanceProjetSouhaiteLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum EcheanceProjetSouhaiteLead : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="EvaluationLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum EvaluationLead : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="RaisonStatutDevis", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum RaisonStatutDevis : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="SourceLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum SourceLead : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="StatutDevis", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum StatutDevis : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="StatutLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum StatutLead : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="StatutPaiement", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum StatutPaiement : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="StatutValidation", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum StatutValidation : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="TypePieceEntity", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum TypePieceEntity : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Simple = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FillTiersPayeur = 1,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="TypeProjet", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum TypeProjet : int {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="TypeTiersLead", Namespace="http://schemas.datacontract.org/2004/07/SM.Commerce.Entities")]
    public enum TypeTiersLead : int {
    }
}
