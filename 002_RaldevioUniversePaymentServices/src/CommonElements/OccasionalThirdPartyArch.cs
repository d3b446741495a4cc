/*
 * Models one archived occasional third party tied to a payment transaction. It carries identity
 * and resident details, the party's address, and a bank block with identifiers, description,
 * currency and its own address. Each record is keyed by an integer ID and linked to a site,
 * transaction number, transaction type and amendment number. Every setter goes through
 * BaseEntity.SetPropertyValue, and some pass a validation callback that records an error code with
 * AddValidationErrorInfo and returns Error. TableBinding attributes map each property to a column
 * named in OccasionalThirdPartyArchDBFields, and the Validate override checks the two country
 * codes that no setter covers.
 */
using System;
using Raldevio.Universe.Kernel;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Setup.Services.Parties;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CurrencyManagement;
using Raldevio.Universe.Setup.Services.CountryManagement;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
	/// <summary>
	/// Inherits SetPropertyValue and AddValidationErrorInfo from BaseEntity, which every setter and
	/// validation method here relies on.
	/// </summary>
	public class OccasionalThirdPartyArch : BaseEntity
	{
		private string m_description;

		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Description)]
		public string Description
		{
			get { return m_description;	}
			set { SetPropertyValue ("Description", ref m_description, value, DescriptionValidation); }
		}

		/// <summary>
		/// Runs as the Description setter's callback with the incoming value. Null and "" both fail
		/// with EmptyMandatoryField under the key Description, while any other text passes,
		/// including a string of spaces, since only IsNullOrEmpty is tested.
		/// </summary>
		protected EntityValidationStatus DescriptionValidation (string newValue, EntityChangeType changeType)
		{
			if (string.IsNullOrEmpty (newValue))
			{
				AddValidationErrorInfo ("Description", (int)OccasionalThirdPartyArchErrorCode.EmptyMandatoryField);
				return EntityValidationStatus.Error;
			}
			return EntityValidationStatus.OK;
		}					

		private string m_corpIDCode;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.CorpIDCode)]
		public string CorpIDCode
		{
			get { return m_corpIDCode;	}
			// No validation callback is passed, so any string is accepted here, null and empty
			// included.
			set { SetPropertyValue ("CorpIDCode", ref m_corpIDCode, value);	}
		}
			
		private short m_additionalIdentifierType;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.AdditionalIdentifierType)]
		public short AdditionalIdentifierType
		{
			get{return m_additionalIdentifierType;}
			set{SetPropertyValue ("AdditionalIdentifierType", ref m_additionalIdentifierType, value, AdditionalIdentifierTypeValidation);}
		}

		/// <summary>
		/// Accepts only values that AdditionalIDType.IsTypeInList recognises; changeType is
		/// ignored, so the rule is the same for every kind of change.
		/// </summary>
		protected EntityValidationStatus AdditionalIdentifierTypeValidation(short newValue, EntityChangeType changeType)
		{
			if (AdditionalIDType.IsTypeInList(newValue) == false)
			{
				AddValidationErrorInfo ("AdditionalIdentifierType", (int)OccasionalThirdPartyArchErrorCode.NotFoundCode);
				return EntityValidationStatus.Error;
			}
			return EntityValidationStatus.OK;
		}
			
		private string m_additionalIdentifier;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.AdditionalIdentifier)]
		public string AdditionalIdentifier
		{
			get{return m_additionalIdentifier;}
			set{SetPropertyValue ("AdditionalIdentifier", ref m_additionalIdentifier, value);}
		}
			
		private bool m_residentFlag;
		
		/// <summary>
		/// Mapped with ConvertableTableBinding and BoolPropertyConverter instead of a plain
		/// TableBinding, so the column goes through that converter rather than binding directly to
		/// the bool.
		/// </summary>
		[ConvertableTableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.ResidentFlag, typeof(BoolPropertyConverter))]
		public bool ResidentFlag
		{
			get {return m_residentFlag;}
			set { SetPropertyValue ("ResidentFlag", ref m_residentFlag, value);}
		}

		private Address m_address;
		
		/// <summary>
		/// Six attributes pair six party columns with members of the Address object named by the
		/// third argument, for example Province with Area and CountryCode with CountryCode. There
		/// is no setter, so those values can only reach the object the getter returns.
		/// </summary>
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Address_Street1, "StreetAddress1")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Address_Street2, "StreetAddress2")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Address_ZipCodeAndCity, "CityZip")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Address_CountryName, "CountryDescription")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.Province, "Area")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.CountryCode, "CountryCode")]
		public Address Address
		{
			get	{
				// Created on the first read with this entity passed in, then reused, so the getter
				// never returns null. Validate depends on this when it reads Address.CountryCode.
				if (m_address == null) {
				    m_address = new Address (this);				
				}
				
				return m_address;
			}
		}

		private string m_bankBICCode;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankBICCode)]
		public string BankBICCode
		{
			get{return m_bankBICCode;}
			set{SetPropertyValue("BankBICCode", ref m_bankBICCode, value);}
		}
			
		private short m_bankAdditionalIdentifierType;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAdditionalIdentifierType)]
		public short BankAdditionalIdentifierType
		{
			get{return m_bankAdditionalIdentifierType;}
			set{SetPropertyValue("BankAdditionalIdentifierType", ref m_bankAdditionalIdentifierType, value, BankAdditionalIdentifierTypeValidation);}
		}

		/// <summary>
		/// Same rule as AdditionalIdentifierTypeValidation, but errors are filed under the key
		/// BankAdditionalIdentifierType.
		/// </summary>
		protected EntityValidationStatus BankAdditionalIdentifierTypeValidation(short newValue, EntityChangeType changeType)
		{
			if (AdditionalIDType.IsTypeInList(newValue) == false)
			{
				AddValidationErrorInfo ("BankAdditionalIdentifierType", (int)OccasionalThirdPartyArchErrorCode.NotFoundCode);
				return EntityValidationStatus.Error;
			}
			return EntityValidationStatus.OK;
		}	
						
		private string m_bankAdditionalIdentifier;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAdditionalIdentifier)]
		public string BankAdditionalIdentifier
		{
			get{return m_bankAdditionalIdentifier;}
			set{SetPropertyValue("BankAdditionalIdentifier", ref m_bankAdditionalIdentifier, value);}
		}
			
		private string m_bankDomiciliation;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankDomiciliation)]
		public string BankDomiciliation
		{
			get{return m_bankDomiciliation;}
			set{SetPropertyValue("BankDomiciliation", ref m_bankDomiciliation, value);}
		}
			
		private string m_bankDescription;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankDescription)]
		public string BankDescription
		{
			get{return m_bankDescription;}
			set { SetPropertyValue ("BankDescription", ref m_bankDescription, value, BankDescriptionValidation); }
		}

		/// <summary>
		/// The bank description is mandatory like Description: null or empty fails with
		/// EmptyMandatoryField.
		/// </summary>
		protected EntityValidationStatus BankDescriptionValidation (string newValue, EntityChangeType changeType)
		{
			if (string.IsNullOrEmpty (newValue))
			{
				AddValidationErrorInfo ("BankDescription", (int)OccasionalThirdPartyArchErrorCode.EmptyMandatoryField);
				return EntityValidationStatus.Error;
			}
			return EntityValidationStatus.OK;
		}					

		private string m_bankCurrencyCode;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankCurrencyCode)]
		public string BankCurrencyCode
		{
			get{return m_bankCurrencyCode;}
			set {
				// The code is upper-cased before SetPropertyValue, so the value handed on and
				// validated is already upper case: "eur" is checked against CurrencyManager as
				// "EUR". ToUpper uses the current culture. Null and empty skip this step, since
				// null.ToUpper() would throw, and reach validation unchanged.
				if (!string.IsNullOrEmpty(value)) {
					value = value.ToUpper();
				}
				SetPropertyValue("BankCurrencyCode", ref m_bankCurrencyCode, value, BankCurrencyCodeValidation);}
		}
		
		/// <summary>
		/// The checks run in order. Null or empty gives EmptyMandatoryField without consulting
		/// CurrencyManager; otherwise a code that CurrencyManager.Instance.IsExist rejects gives
		/// NotFoundCode.
		/// </summary>
		protected EntityValidationStatus BankCurrencyCodeValidation(string newValue, EntityChangeType changeType)
		{
			if (string.IsNullOrEmpty (newValue))
			{
				AddValidationErrorInfo ("BankCurrencyCode", (int)OccasionalThirdPartyArchErrorCode.EmptyMandatoryField);
				return EntityValidationStatus.Error;
			}			
			if (CurrencyManager.Instance.IsExist(newValue) == false)
			{
				AddValidationErrorInfo ("BankCurrencyCode", (int)OccasionalThirdPartyArchErrorCode.NotFoundCode);
				return EntityValidationStatus.Error;
			}			
			
			return EntityValidationStatus.OK;
		}
					
		private Address m_bankAddress;
		
		/// <summary>
		/// Same column-to-member mapping as Address, using the bank columns instead.
		/// </summary>
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAddress_Street1, "StreetAddress1")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAddress_Street2, "StreetAddress2")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAddress_ZipCodeAndCity, "CityZip")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankAddress_CountryName, "CountryDescription")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankProvince, "Area")]
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.BankCountryCode, "CountryCode")]
		public Address BankAddress
		{
			get	{
				// A separate Address instance, also built with this entity, so the party address
				// and the bank address never share an object.
				if (m_bankAddress == null) {
				    m_bankAddress = new Address (this);				
				}
				
				return m_bankAddress;
			}
		}

		private int m_OccasionalThirdPartyArchID;
		
		/// <summary>
		/// Bound to the same column that OccasionalThirdPartyArchFilter.PK_Filter targets.
		/// </summary>
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.OccasionalThirdPartyArchID)]
		public int OccasionalThirdPartyArchID
		{
			get{return m_OccasionalThirdPartyArchID;}
			set{SetPropertyValue("OccasionalThirdPartyArchID", ref m_OccasionalThirdPartyArchID, value);}
		}
			
		/// <summary>
		/// SiteNumber, TransactionNumber and TransactionType are the three values that
		/// OccasionalThirdPartyArchManager.SearchByTrnNumber filters on.
		/// </summary>
		private short m_siteNumber;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.SiteNumber)]
		public short SiteNumber
		{
			get{return m_siteNumber;}
			set{SetPropertyValue("SiteNumber", ref m_siteNumber, value);}
		}
			
		private string m_transactionNumber;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.TransactionNumber)]
		public string TransactionNumber
		{
			get{return m_transactionNumber;}
			set{SetPropertyValue("TransactionNumber", ref m_transactionNumber, value);}
		}

		private TransactionCategories m_transactionType;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.TransactionType)]
		public TransactionCategories TransactionType
		{
			get{return m_transactionType;}
			set{SetPropertyValue("TransactionType", ref m_transactionType, value);}
		}
			
		private int m_amendmentNumber;
		
		[TableBinding(OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.AmendmentNumber)]
		public int AmendmentNumber
		{
			get{return m_amendmentNumber;}
			set{SetPropertyValue("AmendmentNumber", ref m_amendmentNumber, value);}
		}
			
		#region Validate Overrides
		
		/// <summary>
		/// Whole-entity check alongside the per-property callbacks. Both country codes are tested
		/// and errors accumulate instead of stopping at the first. For example, an empty party
		/// country plus an unknown bank country gives Error, with EmptyMandatoryField under
		/// AddressCountryCode and NotFoundCode under BankAddressCountryCode. CountryManager is only
		/// consulted when a code is non-empty.
		/// </summary>
		protected override EntityValidationStatus Validate(EntityChangeType changeType)
		{
			var status = EntityValidationStatus.OK;
			
			if (string.IsNullOrEmpty (Address.CountryCode))
			{
				AddValidationErrorInfo ("AddressCountryCode", (int)OccasionalThirdPartyArchErrorCode.EmptyMandatoryField);
				status = EntityValidationStatus.Error;
			}
			else if(CountryManager.Instance.IsExist (Address.CountryCode) == false)
			{
				AddValidationErrorInfo ("AddressCountryCode", (int)OccasionalThirdPartyArchErrorCode.NotFoundCode);
				status = EntityValidationStatus.Error;
			}
			
			if (string.IsNullOrEmpty (BankAddress.CountryCode))
			{
				AddValidationErrorInfo ("BankAddressCountryCode", (int)OccasionalThirdPartyArchErrorCode.EmptyMandatoryField);
				status = EntityValidationStatus.Error;
			}
			else if (CountryManager.Instance.IsExist (BankAddress.CountryCode) == false)
			{
				AddValidationErrorInfo ("BankAddressCountryCode", (int)OccasionalThirdPartyArchErrorCode.NotFoundCode);
				status = EntityValidationStatus.Error;
			}

		
			return status;
		}
		#endregion Validate Overrides
	}
}
