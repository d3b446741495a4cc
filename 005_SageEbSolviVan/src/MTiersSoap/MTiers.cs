namespace Sage.Eb.SolviVan.MTiersSoap
{
	#region Namespaces

	using System;
	using System.CodeDom.Compiler;
	using System.Diagnostics;
	using System.Runtime.Serialization;


	#endregion

	[Serializable]
	[DebuggerStepThrough]
	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	[DataContract(Name = "MTiers", Namespace = "http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
	public class MTiers : MTiersRoot
	{
		#region Fields

		[OptionalField]
		private MAdresses AdressesField;

		[OptionalField]
		private MInterlocuteur InterlocuteurPrincipalField;

		[OptionalField]
		private MInterlocuteurs InterlocuteursField;

		[OptionalField]
		private MIbans IbansField;

		[OptionalField]
		private MParc ParcField;

		[OptionalField]
		private MAgrements AgrementsField;

		[OptionalField]
		private MTiersTranscos TiersTranscoesField;

		[OptionalField]
		private MTiers[] TiersEnfantMMField;

		[OptionalField]
		private MTiers[] TiersEnfantFilialeField;

		[OptionalField]
		private MTiers TiersParentMMField;

		[OptionalField]
		private MTiers TiersParentFilialeField;

		[OptionalField]
		private double? EncoursAccordeField;

		[OptionalField]
		private double? EncoursUtiliseField;

		[OptionalField]
		private string CodeTiersCibleField;

		[OptionalField]
		private string UrlMandatSepaSigneField;

		[OptionalField]
		private string AutreNumeroTelField;

		[OptionalField]
		private bool? ChoixFactureElectroniqueField;

		[OptionalField]
		private long? ContactFacture_PivotIdField;

		[OptionalField]
		private MInterlocuteur ContactFactureField;

		[OptionalField]
		private bool? TiersPartenaireField;

		[OptionalField]
		private CategorieClient CategorieClientField;

		[OptionalField]
		private string MPNPartenaireField;

		[OptionalField]
		private SanctionPolicy SanctionPolicyField;

		[OptionalField]
		private DateTime? SanctionPolicyDateFinAccordField;

		[OptionalField]
		private DueDiligence DueDiligenceField;

		[OptionalField]
		private DateTime? DueDiligenceDateFinAdhesionField;

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets les Adresses.
		/// </summary>
		[DataMember]
		public MAdresses Adresses
		{
			get
			{
				return this.AdressesField;
			}

			set
			{
				if (!object.ReferenceEquals(this.AdressesField, value))
				{
					this.AdressesField = value;
					this.RaisePropertyChanged("Adresses");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'InterlocuteurPrincipal.
		/// </summary>
		[DataMember]
		public MInterlocuteur InterlocuteurPrincipal
		{
			get
			{
				return this.InterlocuteurPrincipalField;
			}

			set
			{
				if (!object.ReferenceEquals(this.InterlocuteurPrincipalField, value))
				{
					this.InterlocuteurPrincipalField = value;
					this.RaisePropertyChanged("InterlocuteurPrincipal");
				}
			}
		}

		/// <summary>
		/// Gets or sets les Interlocuteurs.
		/// </summary>
		[DataMember]
		public MInterlocuteurs Interlocuteurs
		{
			get
			{
				return this.InterlocuteursField;
			}

			set
			{
				if (!object.ReferenceEquals(this.InterlocuteursField, value))
				{
					this.InterlocuteursField = value;
					this.RaisePropertyChanged("Interlocuteurs");
				}
			}
		}

		/// <summary>
		/// Gets or sets les Ibans.
		/// </summary>
		[DataMember(Order = 3)]
		public MIbans Ibans
		{
			get
			{
				return this.IbansField;
			}

			set
			{
				if (!object.ReferenceEquals(this.IbansField, value))
				{
					this.IbansField = value;
					this.RaisePropertyChanged("Ibans");
				}
			}
		}

		/// <summary>
		/// Gets or sets les Parc.
		/// </summary>
		[DataMember(Order = 4)]
		public MParc Parc
		{
			get
			{
				return this.ParcField;
			}

			set
			{
				if (!object.ReferenceEquals(this.ParcField, value))
				{
					this.ParcField = value;
					this.RaisePropertyChanged("Parc");
				}
			}
		}

		/// <summary>
		/// Gets or sets les Agrements.
		/// </summary>
		[DataMember(Order = 5)]
		public MAgrements Agrements
		{
			get
			{
				return this.AgrementsField;
			}

			set
			{
				if (!object.ReferenceEquals(this.AgrementsField, value))
				{
					this.AgrementsField = value;
					this.RaisePropertyChanged("Agrements");
				}
			}
		}

		/// <summary>
		/// Gets or sets les TiersTranscoes.
		/// </summary>
		[DataMember(Order = 6)]
		public MTiersTranscos TiersTranscoes
		{
			get
			{
				return this.TiersTranscoesField;
			}

			set
			{
				if (!object.ReferenceEquals(this.TiersTranscoesField, value))
				{
					this.TiersTranscoesField = value;
					this.RaisePropertyChanged("TiersTranscoes");
				}
			}
		}

		/// <summary>
		/// Gets or sets les TiersEnfantMM.
		/// </summary>
		[DataMember(Order = 7)]
		public MTiers[] TiersEnfantMM
		{
			get
			{
				return this.TiersEnfantMMField;
			}

			set
			{
				if (!object.ReferenceEquals(this.TiersEnfantMMField, value))
				{
					this.TiersEnfantMMField = value;
					this.RaisePropertyChanged("TiersEnfantMM");
				}
			}
		}

		/// <summary>
		/// Gets or sets les TiersEnfantFiliale.
		/// </summary>
		[DataMember(Order = 8)]
		public MTiers[] TiersEnfantFiliale
		{
			get
			{
				return this.TiersEnfantFilialeField;
			}

			set
			{
				if (!object.ReferenceEquals(this.TiersEnfantFilialeField, value))
				{
					this.TiersEnfantFilialeField = value;
					this.RaisePropertyChanged("TiersEnfantFiliale");
				}
			}
		}

		/// <summary>
		/// Gets or sets le TiersParentMM.
		/// </summary>
		[DataMember(Order = 9)]
		public MTiers TiersParentMM
		{
			get
			{
				return this.TiersParentMMField;
			}

			set
			{
				if (!object.ReferenceEquals(this.TiersParentMMField, value))
				{
					this.TiersParentMMField = value;
					this.RaisePropertyChanged("TiersParentMM");
				}
			}
		}

		/// <summary>
		/// Gets or sets le TiersParentFiliale.
		/// </summary>
		[DataMember(Order = 10)]
		public MTiers TiersParentFiliale
		{
			get
			{
				return this.TiersParentFilialeField;
			}

			set
			{
				if (!object.ReferenceEquals(this.TiersParentFilialeField, value))
				{
					this.TiersParentFilialeField = value;
					this.RaisePropertyChanged("TiersParentFiliale");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'EncoursAccorde.
		/// </summary>
		[DataMember(Order = 11)]
		public double? EncoursAccorde
		{
			get
			{
				return this.EncoursAccordeField;
			}
			set
			{
				if (!this.EncoursAccordeField.Equals(value))
				{
					this.EncoursAccordeField = value;
					this.RaisePropertyChanged("EncoursAccorde");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'EncoursUtilise.
		/// </summary>
		[DataMember(Order = 12)]
		public double? EncoursUtilise
		{
			get
			{
				return this.EncoursUtiliseField;
			}
			set
			{
				if (!this.EncoursUtiliseField.Equals(value))
				{
					this.EncoursUtiliseField = value;
					this.RaisePropertyChanged("EncoursUtilise");
				}
			}
		}

		/// <summary>
		/// Gets or sets le CodeTiersCible.
		/// </summary>
		[DataMember(Order = 13)]
		public string CodeTiersCible
		{
			get
			{
				return this.CodeTiersCibleField;
			}

			set
			{
				if (!object.ReferenceEquals(this.CodeTiersCibleField, value))
				{
					this.CodeTiersCibleField = value;
					this.RaisePropertyChanged("CodeTiersCible");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'UrlMandatSepaSigne.
		/// </summary>
		[DataMember(Order = 14)]
		public string UrlMandatSepaSigne
		{
			get
			{
				return this.UrlMandatSepaSigneField;
			}
			set
			{
				if (!object.ReferenceEquals(this.UrlMandatSepaSigneField, value))
				{
					this.UrlMandatSepaSigneField = value;
					this.RaisePropertyChanged("UrlMandatSepaSigne");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'AutreNumeroTel.
		/// </summary>
		[DataMember(Order = 15)]
		public string AutreNumeroTel
		{
			get
			{
				return this.AutreNumeroTelField;
			}
			set
			{
				if (!object.ReferenceEquals(this.AutreNumeroTelField, value))
				{
					this.AutreNumeroTelField = value;
					this.RaisePropertyChanged("AutreNumeroTel");
				}
			}
		}

		/// <summary>
		/// Gets or sets si le ChoixFactureElectronique.
		/// </summary>
		[DataMember(Order = 16)]
		public bool? ChoixFactureElectronique
		{
			get
			{
				return this.ChoixFactureElectroniqueField;
			}
			set
			{
				if (!this.ChoixFactureElectroniqueField.Equals(value))
				{
					this.ChoixFactureElectroniqueField = value;
					this.RaisePropertyChanged("ChoixFactureElectronique");
				}
			}
		}

		/// <summary>
		/// Gets or sets le ContactFacture_PivotId.
		/// </summary>
		[DataMember(Order = 17)]
		public long? ContactFacture_PivotId
		{
			get
			{
				return this.ContactFacture_PivotIdField;
			}
			set
			{
				if (!this.ContactFacture_PivotIdField.Equals(value))
				{
					this.ContactFacture_PivotIdField = value;
					this.RaisePropertyChanged("ContactFacture_PivotId");
				}
			}
		}

		/// <summary>
		/// Gets or sets le ContactFacture.
		/// </summary>
		[DataMember(Order = 18)]
		public MInterlocuteur ContactFacture
		{
			get
			{
				return this.ContactFactureField;
			}

			set
			{
				if (!object.ReferenceEquals(this.ContactFactureField, value))
				{
					this.ContactFactureField = value;
					this.RaisePropertyChanged("ContactFacture");
				}
			}
		}

		/// <summary>
		/// Gets or sets si le TiersPartenaire.
		/// </summary>
		[DataMember(Order = 19)]
		public bool? TiersPartenaire
		{
			get
			{
				return this.TiersPartenaireField;
			}
			set
			{
				if (!this.TiersPartenaireField.Equals(value))
				{
					this.TiersPartenaireField = value;
					this.RaisePropertyChanged("TiersPartenaire");
				}
			}
		}

		/// <summary>
		/// Gets or sets la CategorieClient.
		/// </summary>
		[DataMember(Order = 20)]
		public CategorieClient CategorieClient
		{
			get
			{
				return this.CategorieClientField;
			}
			set
			{
				if (!this.CategorieClientField.Equals(value))
				{
					this.CategorieClientField = value;
					this.RaisePropertyChanged("CategorieClient");
				}
			}
		}

		/// <summary>
		/// Gets or sets le MPNPartenaire.
		/// </summary>
		[DataMember(Order = 21)]
		public string MPNPartenaire
		{
			get
			{
				return this.MPNPartenaireField;
			}

			set
			{
				if (!object.ReferenceEquals(this.MPNPartenaireField, value))
				{
					this.MPNPartenaireField = value;
					this.RaisePropertyChanged("MPNPartenaire");
				}
			}
		}

		/// <summary>
		/// Gets or sets le SanctionPolicy.
		/// </summary>
		[DataMember(Order=22)]
		public SanctionPolicy SanctionPolicy
		{
			get
			{
				return this.SanctionPolicyField;
			}
			set
			{
				if (!this.SanctionPolicyField.Equals(value))
				{
					this.SanctionPolicyField = value;
					this.RaisePropertyChanged("SanctionPolicy");
				}
			}
		}

		/// <summary>
		/// Gets or sets le SanctionPolicyDateFinAccord.
		/// </summary>
		[DataMember(Order=23)]
		public DateTime? SanctionPolicyDateFinAccord
		{
			get
			{
				return this.SanctionPolicyDateFinAccordField;
			}
			set
			{
				if (!this.SanctionPolicyDateFinAccordField.Equals(value))
				{
					this.SanctionPolicyDateFinAccordField = value;
					this.RaisePropertyChanged("SanctionPolicyDateFinAccord");
				}
			}
		}

		/// <summary>
		/// Gets or sets le DueDiligence.
		/// </summary>
		[DataMember(Order=24)]
		public DueDiligence DueDiligence
		{
			get
			{
				return this.DueDiligenceField;
			}
			set
			{
				if (!this.DueDiligenceField.Equals(value))
				{
					this.DueDiligenceField = value;
					this.RaisePropertyChanged("DueDiligence");
				}
			}
		}

		/// <summary>
		/// Gets or sets le DueDiligenceDateFinAdhesion.
		/// </summary>
		[DataMember(Order=25)]
		public DateTime? DueDiligenceDateFinAdhesion
		{
			get
			{
				return this.DueDiligenceDateFinAdhesionField;
			}
			set
			{
				if (!this.DueDiligenceDateFinAdhesionField.Equals(value))
				{
					this.DueDiligenceDateFinAdhesionField = value;
					this.RaisePropertyChanged("DueDiligenceDateFinAdhesion");
				}
			}
		}

		#endregion
	}
}
