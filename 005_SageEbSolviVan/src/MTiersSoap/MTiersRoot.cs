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
	[DataContract(Name = "MTiersRoot", Namespace = "http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
	[KnownType(typeof(MTiers))]
	public class MTiersRoot : _BaseTiers
	{
		#region Fields

		[OptionalField]
		private string CodeTiersField;

		[OptionalField]
		private string CodeTiersIsisField;

		[OptionalField]
		private string CodeTiersCielField;

		[OptionalField]
		private string EtatField;

		[OptionalField]
		private string NomCommercialField;

		[OptionalField]
		private string RaisonSocialeField;

		[OptionalField]
		private TypeTiers TypeTiersField;

		[OptionalField]
		private string TelephonePrincipalField;

		[OptionalField]
		private string EmailField;

		[OptionalField]
		private SecteurActivite SecteurActiviteField;

		[OptionalField]
		private StatutTiers StatutTiersField;

		[OptionalField]
		private NaturePartenaire NaturePartenaireField;

		[OptionalField]
		private StatutPartenaire StatutPartenaireField;

		[OptionalField]
		private string SiretField;

		[OptionalField]
		private string NafField;

		[OptionalField]
		private TrancheEffectif EffectifField;

		[OptionalField]
		private bool IsAncientClientField;

		[OptionalField]
		private TiersProductionValue TiersProductionValueField;

		[OptionalField]
		private DefautTiersValue DefautTiersValueField;

		[OptionalField]
		private long? InterlocuteurPrincipal_PivotIdField;

		[OptionalField]
		private double? EnCoursCalculeField;

		[OptionalField]
		private TypeTiersExpertComptable TypeTiersECField;

		[OptionalField]
		private AffiliationExpertComptable AffiliationECField;

		[OptionalField]
		private string TrancheEffectifCameleonField;

		[OptionalField]
		private string SecteurActiviteCameleonField;

		[OptionalField]
		private string AffiliationCameleonField;

		[OptionalField]
		private string SepaRUMField;

		[OptionalField]
		private StatutMandat StatutMandatField;

		[OptionalField]
		private DateTime? DateDernierAchatField;

		[OptionalField]
		private float? PrimeFideliteField;

		[OptionalField]
		private bool? ActifCRMField;

		#endregion

		#region Properties

		[DataMember]
		public string CodeTiers
		{
			get
			{
				return this.CodeTiersField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodeTiersField, value))
				{
					this.CodeTiersField = value;
					this.RaisePropertyChanged("CodeTiers");
				}
			}
		}

		[DataMember]
		public string CodeTiersIsis
		{
			get
			{
				return this.CodeTiersIsisField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodeTiersIsisField, value))
				{
					this.CodeTiersIsisField = value;
					this.RaisePropertyChanged("CodeTiersIsis");
				}
			}
		}

		[DataMember(Order=2)]
		public string CodeTiersCiel
		{
			get
			{
				return this.CodeTiersCielField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodeTiersCielField, value))
				{
					this.CodeTiersCielField = value;
					this.RaisePropertyChanged("CodeTiersCiel");
				}
			}
		}

		[DataMember(Order=3)]
		public string Etat
		{
			get
			{
				return this.EtatField;
			}
			set
			{
				if (!object.ReferenceEquals(this.EtatField, value))
				{
					this.EtatField = value;
					this.RaisePropertyChanged("Etat");
				}
			}
		}

		[DataMember(Order=4)]
		public string NomCommercial
		{
			get
			{
				return this.NomCommercialField;
			}
			set
			{
				if (!object.ReferenceEquals(this.NomCommercialField, value))
				{
					this.NomCommercialField = value;
					this.RaisePropertyChanged("NomCommercial");
				}
			}
		}

		[DataMember(Order=5)]
		public string RaisonSociale
		{
			get
			{
				return this.RaisonSocialeField;
			}
			set
			{
				if (!object.ReferenceEquals(this.RaisonSocialeField, value))
				{
					this.RaisonSocialeField = value;
					this.RaisePropertyChanged("RaisonSociale");
				}
			}
		}

		[DataMember(Order=6)]
		public TypeTiers TypeTiers
		{
			get
			{
				return this.TypeTiersField;
			}
			set
			{
				if (!this.TypeTiersField.Equals(value))
				{
					this.TypeTiersField = value;
					this.RaisePropertyChanged("TypeTiers");
				}
			}
		}

		[DataMember(Order=7)]
		public string TelephonePrincipal
		{
			get
			{
				return this.TelephonePrincipalField;
			}
			set
			{
				if (!object.ReferenceEquals(this.TelephonePrincipalField, value))
				{
					this.TelephonePrincipalField = value;
					this.RaisePropertyChanged("TelephonePrincipal");
				}
			}
		}

		[DataMember(Order=8)]
		public string Email
		{
			get
			{
				return this.EmailField;
			}
			set
			{
				if (!object.ReferenceEquals(this.EmailField, value))
				{
					this.EmailField = value;
					this.RaisePropertyChanged("Email");
				}
			}
		}

		[DataMember(Order=9)]
		public SecteurActivite SecteurActivite
		{
			get
			{
				return this.SecteurActiviteField;
			}
			set
			{
				if (!this.SecteurActiviteField.Equals(value))
				{
					this.SecteurActiviteField = value;
					this.RaisePropertyChanged("SecteurActivite");
				}
			}
		}

		[DataMember(Order=10)]
		public StatutTiers StatutTiers
		{
			get
			{
				return this.StatutTiersField;
			}
			set
			{
				if (!this.StatutTiersField.Equals(value))
				{
					this.StatutTiersField = value;
					this.RaisePropertyChanged("StatutTiers");
				}
			}
		}

		[DataMember(Order=11)]
		public NaturePartenaire NaturePartenaire
		{
			get
			{
				return this.NaturePartenaireField;
			}
			set
			{
				if (!this.NaturePartenaireField.Equals(value))
				{
					this.NaturePartenaireField = value;
					this.RaisePropertyChanged("NaturePartenaire");
				}
			}
		}

		[DataMember(Order=12)]
		public StatutPartenaire StatutPartenaire
		{
			get
			{
				return this.StatutPartenaireField;
			}
			set
			{
				if (!this.StatutPartenaireField.Equals(value))
				{
					this.StatutPartenaireField = value;
					this.RaisePropertyChanged("StatutPartenaire");
				}
			}
		}

		[DataMember(Order=13)]
		public string Siret
		{
			get
			{
				return this.SiretField;
			}
			set
			{
				if (!object.ReferenceEquals(this.SiretField, value))
				{
					this.SiretField = value;
					this.RaisePropertyChanged("Siret");
				}
			}
		}

		[DataMember(Order=14)]
		public string Naf
		{
			get
			{
				return this.NafField;
			}
			set
			{
				if (!object.ReferenceEquals(this.NafField, value))
				{
					this.NafField = value;
					this.RaisePropertyChanged("Naf");
				}
			}
		}

		[DataMember(Order=15)]
		public TrancheEffectif Effectif
		{
			get
			{
				return this.EffectifField;
			}
			set
			{
				if (!this.EffectifField.Equals(value))
				{
					this.EffectifField = value;
					this.RaisePropertyChanged("Effectif");
				}
			}
		}

		[DataMember(Order=16)]
		public bool IsAncientClient
		{
			get
			{
				return this.IsAncientClientField;
			}
			set
			{
				if (!this.IsAncientClientField.Equals(value))
				{
					this.IsAncientClientField = value;
					this.RaisePropertyChanged("IsAncientClient");
				}
			}
		}

		[DataMember(Order=17)]
		public TiersProductionValue TiersProductionValue
		{
			get
			{
				return this.TiersProductionValueField;
			}
			set
			{
				if (!object.ReferenceEquals(this.TiersProductionValueField, value))
				{
					this.TiersProductionValueField = value;
					this.RaisePropertyChanged("TiersProductionValue");
				}
			}
		}

		[DataMember(Order=18)]
		public DefautTiersValue DefautTiersValue
		{
			get
			{
				return this.DefautTiersValueField;
			}
			set
			{
				if (!object.ReferenceEquals(this.DefautTiersValueField, value))
				{
					this.DefautTiersValueField = value;
					this.RaisePropertyChanged("DefautTiersValue");
				}
			}
		}

		[DataMember(Order=19)]
		public long? InterlocuteurPrincipal_PivotId
		{
			get
			{
				return this.InterlocuteurPrincipal_PivotIdField;
			}
			set
			{
				if (!this.InterlocuteurPrincipal_PivotIdField.Equals(value))
				{
					this.InterlocuteurPrincipal_PivotIdField = value;
					this.RaisePropertyChanged("InterlocuteurPrincipal_PivotId");
				}
			}
		}

		[DataMember(Order=20)]
		public double? EnCoursCalcule
		{
			get
			{
				return this.EnCoursCalculeField;
			}
			set
			{
				if (!this.EnCoursCalculeField.Equals(value))
				{
					this.EnCoursCalculeField = value;
					this.RaisePropertyChanged("EnCoursCalcule");
				}
			}
		}

		[DataMember(Order=21)]
		public TypeTiersExpertComptable TypeTiersEC
		{
			get
			{
				return this.TypeTiersECField;
			}
			set
			{
				if (!this.TypeTiersECField.Equals(value))
				{
					this.TypeTiersECField = value;
					this.RaisePropertyChanged("TypeTiersEC");
				}
			}
		}

		[DataMember(Order=22)]
		public AffiliationExpertComptable AffiliationEC
		{
			get
			{
				return this.AffiliationECField;
			}
			set
			{
				if (!this.AffiliationECField.Equals(value))
				{
					this.AffiliationECField = value;
					this.RaisePropertyChanged("AffiliationEC");
				}
			}
		}

		[DataMember(Order=23)]
		public string TrancheEffectifCameleon
		{
			get
			{
				return this.TrancheEffectifCameleonField;
			}
			set
			{
				if (!object.ReferenceEquals(this.TrancheEffectifCameleonField, value))
				{
					this.TrancheEffectifCameleonField = value;
					this.RaisePropertyChanged("TrancheEffectifCameleon");
				}
			}
		}

		[DataMember(Order=24)]
		public string SecteurActiviteCameleon
		{
			get
			{
				return this.SecteurActiviteCameleonField;
			}
			set
			{
				if (!object.ReferenceEquals(this.SecteurActiviteCameleonField, value))
				{
					this.SecteurActiviteCameleonField = value;
					this.RaisePropertyChanged("SecteurActiviteCameleon");
				}
			}
		}

		[DataMember(Order=25)]
		public string AffiliationCameleon
		{
			get
			{
				return this.AffiliationCameleonField;
			}
			set
			{
				if (!object.ReferenceEquals(this.AffiliationCameleonField, value))
				{
					this.AffiliationCameleonField = value;
					this.RaisePropertyChanged("AffiliationCameleon");
				}
			}
		}

		[DataMember(Order=26)]
		public string SepaRUM
		{
			get
			{
				return this.SepaRUMField;
			}
			set
			{
				if (!object.ReferenceEquals(this.SepaRUMField, value))
				{
					this.SepaRUMField = value;
					this.RaisePropertyChanged("SepaRUM");
				}
			}
		}

		[DataMember(Order=27)]
		public StatutMandat StatutMandat
		{
			get
			{
				return this.StatutMandatField;
			}
			set
			{
				if (!this.StatutMandatField.Equals(value))
				{
					this.StatutMandatField = value;
					this.RaisePropertyChanged("StatutMandat");
				}
			}
		}

		[DataMember(Order=28)]
		public DateTime? DateDernierAchat
		{
			get
			{
				return this.DateDernierAchatField;
			}
			set
			{
				if (!this.DateDernierAchatField.Equals(value))
				{
					this.DateDernierAchatField = value;
					this.RaisePropertyChanged("DateDernierAchat");
				}
			}
		}

		[DataMember(Order=29)]
		public float? PrimeFidelite
		{
			get
			{
				return this.PrimeFideliteField;
			}
			set
			{
				if (!this.PrimeFideliteField.Equals(value))
				{
					this.PrimeFideliteField = value;
					this.RaisePropertyChanged("PrimeFidelite");
				}
			}
		}

		[DataMember(Order=30)]
		public bool? ActifCRM
		{
			get
			{
				return this.ActifCRMField;
			}
			set
			{
				if (!this.ActifCRMField.Equals(value))
				{
					this.ActifCRMField = value;
					this.RaisePropertyChanged("ActifCRM");
				}
			}
		}

		#endregion
	}
}
