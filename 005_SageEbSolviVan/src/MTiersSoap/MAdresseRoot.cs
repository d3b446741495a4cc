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
	[DataContract(Name = "MAdresseRoot", Namespace = "http://schemas.datacontract.org/2004/07/SM.Tiers.Entities")]
	[KnownType(typeof(MAdresse))]
	public class MAdresseRoot:_BaseTiers
	{
		#region Fields

		[OptionalField]
		private TypeAdresse TypeAdresseField;

		[OptionalField]
		private string NomField;

		[OptionalField]
		private string CodePays2AlphaField;

		[OptionalField]
		private string Adresse1Field;

		[OptionalField]
		private string Adresse2Field;

		[OptionalField]
		private string Adresse3Field;

		[OptionalField]
		private string VilleField;

		[OptionalField]
		private string CodePostalField;

		[OptionalField]
		private bool? NPAIField;

		[OptionalField]
		private long? Tiers_PivotIdField;

		[OptionalField]
		private long? Interlocuteur_PivotIdField;

		[OptionalField]
		private string CodeTiersHistoriqueField;

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets le TypeAdresse.
		/// </summary>
		[DataMember]
		public TypeAdresse TypeAdresse
		{
			get
			{
				return this.TypeAdresseField;
			}
			set
			{
				if (!this.TypeAdresseField.Equals(value))
				{
					this.TypeAdresseField = value;
					this.RaisePropertyChanged("TypeAdresse");
				}
			}
		}

		/// <summary>
		/// Gets or sets le Nom.
		/// </summary>
		[DataMember(Order = 1)]
		public string Nom
		{
			get
			{
				return this.NomField;
			}
			set
			{
				if (!object.ReferenceEquals(this.NomField, value))
				{
					this.NomField = value;
					this.RaisePropertyChanged("Nom");
				}
			}
		}

		/// <summary>
		/// Gets or sets le CodePays2Alpha.
		/// </summary>
		[DataMember(Order = 2)]
		public string CodePays2Alpha
		{
			get
			{
				return this.CodePays2AlphaField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodePays2AlphaField, value))
				{
					this.CodePays2AlphaField = value;
					this.RaisePropertyChanged("CodePays2Alpha");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'Adresse1.
		/// </summary>
		[DataMember(Order = 3)]
		public string Adresse1
		{
			get
			{
				return this.Adresse1Field;
			}
			set
			{
				if (!object.ReferenceEquals(this.Adresse1Field, value))
				{
					this.Adresse1Field = value;
					this.RaisePropertyChanged("Adresse1");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'Adresse2.
		/// </summary>
		[DataMember(Order = 4)]
		public string Adresse2
		{
			get
			{
				return this.Adresse2Field;
			}
			set
			{
				if (!object.ReferenceEquals(this.Adresse2Field, value))
				{
					this.Adresse2Field = value;
					this.RaisePropertyChanged("Adresse2");
				}
			}
		}

		/// <summary>
		/// Gets or sets l'Adresse3.
		/// </summary>
		[DataMember(Order = 5)]
		public string Adresse3
		{
			get
			{
				return this.Adresse3Field;
			}
			set
			{
				if (!object.ReferenceEquals(this.Adresse3Field, value))
				{
					this.Adresse3Field = value;
					this.RaisePropertyChanged("Adresse3");
				}
			}
		}

		/// <summary>
		/// Gets or sets la Ville.
		/// </summary>
		[DataMember(Order = 6)]
		public string Ville
		{
			get
			{
				return this.VilleField;
			}
			set
			{
				if (!object.ReferenceEquals(this.VilleField, value))
				{
					this.VilleField = value;
					this.RaisePropertyChanged("Ville");
				}
			}
		}

		/// <summary>
		/// Gets or sets la CodePostal.
		/// </summary>
		[DataMember(Order = 7)]
		public string CodePostal
		{
			get
			{
				return this.CodePostalField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodePostalField, value))
				{
					this.CodePostalField = value;
					this.RaisePropertyChanged("CodePostal");
				}
			}
		}

		/// <summary>
		/// Gets or sets si la NPAI.
		/// </summary>
		[DataMember(Order = 8)]
		public bool? NPAI
		{
			get
			{
				return this.NPAIField;
			}
			set
			{
				if (!this.NPAIField.Equals(value))
				{
					this.NPAIField = value;
					this.RaisePropertyChanged("NPAI");
				}
			}
		}

		/// <summary>
		/// Gets or sets le Tiers_PivotId.
		/// </summary>
		[DataMember(Order = 9)]
		public long? Tiers_PivotId
		{
			get
			{
				return this.Tiers_PivotIdField;
			}
			set
			{
				if (!this.Tiers_PivotIdField.Equals(value))
				{
					this.Tiers_PivotIdField = value;
					this.RaisePropertyChanged("Tiers_PivotId");
				}
			}
		}

		/// <summary>
		/// Gets or sets le Interlocuteur_PivotId.
		/// </summary>
		[DataMember(Order = 10)]
		public long? Interlocuteur_PivotId
		{
			get
			{
				return this.Interlocuteur_PivotIdField;
			}
			set
			{
				if (!this.Interlocuteur_PivotIdField.Equals(value))
				{
					this.Interlocuteur_PivotIdField = value;
					this.RaisePropertyChanged("Interlocuteur_PivotId");
				}
			}
		}

		/// <summary>
		/// Gets or sets le CodeTiersHistorique.
		/// </summary>
		[DataMember(Order = 11)]
		public string CodeTiersHistorique
		{
			get
			{
				return this.CodeTiersHistoriqueField;
			}
			set
			{
				if (!object.ReferenceEquals(this.CodeTiersHistoriqueField, value))
				{
					this.CodeTiersHistoriqueField = value;
					this.RaisePropertyChanged("CodeTiersHistorique");
				}
			}
		}

		#endregion
	}
}
