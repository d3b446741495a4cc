/*
 * Fills an occasional beneficiary entity from an import record and reports problems to the owning
 * import processor as rejects. PerformProcess routes by import mode. Create builds a new entity
 * through the manager, while other modes look the entity up by transaction number, type and site,
 * and only Update then copies import fields onto it. ExtractOccasionalBeneficiary reads each
 * field, passing the entity's current value as the default, and adds rejects for a missing
 * description or a failed identifier check. StoreRejects must run after processing, because it
 * turns the entity's own validation errors into rejects through the two maps built in the
 * constructor.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements
{
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using Raldevio.Universe.Kernel.Entities;
    using Raldevio.Universe.Payment.CommonElements;
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement;

    using ImportMode = Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement.ImportMode;

    public class OccasionalBeneficiaryProcessor
    {
        #region .  Data Member  .

        /// <summary>
        /// Entity being processed. It is null until ProcessFields or CreateOccasionalThirdParty
        /// sets it, and it is set back to null when an update lookup finds nothing.
        /// </summary>
        protected BeneficiaryOccasionalThirdParty _occasionalBeneficiary;
        protected readonly BaseBaseImportProcessor _processor;
        protected readonly IntegrationStructure _integrationStructure;
        protected readonly OccasionalBeneficiaryTHPyProperties _properties;
        private readonly BeneficiaryOccasionalThirdPartyManager _occTHPmanager;

        /// <summary>
        /// Translates the entity's validation error codes into import reject codes for
        /// StoreRejects; only two codes are mapped.
        /// </summary>
        protected Dictionary<OccasionalThirdPartyErrorCode, CoreRejectCode> _occBeneficiaryTHPErrorCodes;
        /// <summary>
        /// Maps entity property names to the import field keys that a validation error is reported
        /// against.
        /// </summary>
        protected StringDictionary _occThirdPartyFields;

        #endregion

        #region .  Constructor  .

        public OccasionalBeneficiaryProcessor(BaseBaseImportProcessor processor, IntegrationStructure structure, OccasionalBeneficiaryTHPyProperties properties, BeneficiaryOccasionalThirdPartyManager occTHPmanager)
        {
            _processor = processor;
            _integrationStructure = structure;
            _properties = properties;
            _occTHPmanager = occTHPmanager;

            // The manager is initialised once here, before any NewInstance, SearchByTrnNumber or
            // RejectAllChanges call; a null manager throws at this line.
            _occTHPmanager.Initialize();
            _occasionalBeneficiary = null;

            InitRejectInfoForEntities();
        }

        #endregion

        #region .  Initialization  .

        protected void InitRejectInfoForEntities()
        {
            // Both maps are created fresh, so calling this again replaces the earlier entries
            // instead of throwing on duplicate keys in Add.
            _occBeneficiaryTHPErrorCodes = new Dictionary<OccasionalThirdPartyErrorCode, CoreRejectCode>();
            _occThirdPartyFields = new StringDictionary();

            // map the RALDEVIO errorCodes into Integration ErrorCodes
            _occBeneficiaryTHPErrorCodes.Add(OccasionalThirdPartyErrorCode.DescriptionNull, CoreRejectCode.MandatoryFieldValueMissing);
            _occBeneficiaryTHPErrorCodes.Add(OccasionalThirdPartyErrorCode.RegexIdentifierValidation, CoreRejectCode.InvalidValue);

            // StringDictionary keys are case-insensitive, so a property name matches regardless of
            // letter case.
            _occThirdPartyFields.Add("Description", "ImpExp_OccasionalBeneficiaryDescription");
            _occThirdPartyFields.Add("CorpIDCode", "ImpExp_OccasionalBeneficiaryCorpIDCode");
            _occThirdPartyFields.Add("AdditionalIdentifierType", "ImpExp_OccasionalBeneficiaryIdentifierType");
            _occThirdPartyFields.Add("AdditionalIdentifier", "ImpExp_OccasionalBeneficiaryIdentifier");
            _occThirdPartyFields.Add("ResidentFlag", "ImpExp_OccasionalBeneficiaryResidentFlag");
            _occThirdPartyFields.Add("AddressStreet1", "ImpExp_OccasionalBeneficiaryAddress1");
            _occThirdPartyFields.Add("AddressStreet2", "ImpExp_OccasionalBeneficiaryAddress2");
            _occThirdPartyFields.Add("AddressCityZip", "ImpExp_OccasionalBeneficiaryAddress3");
            _occThirdPartyFields.Add("AddressProvince", "ImpExp_OccasionalBeneficiaryProvince");
            _occThirdPartyFields.Add("AddressCountryCode", "ImpExp_OccasionalBeneficiaryCountryCode");
        }
        #endregion

        #region .  PROTECTED Helping Functions  .

        /// <summary>
        /// Reads a string field, defaulting to oldValue, and reports whether the caller should
        /// assign it. That is always true in Create mode; otherwise it is true only when the value
        /// has a non-whitespace character. Example: in Update mode, a field of three spaces trims
        /// to length 0 and yields false, so the existing value is kept.
        /// </summary>
        protected bool GetProperty(string key, string oldValue, out string newValue)
        {
            newValue = _integrationStructure.GetStringFieldValue(key, oldValue);
            if (_processor.ImportMode == ImportMode.Create ||
                !string.IsNullOrEmpty(newValue) && (newValue.Trim().Length > 0))
                return true;
            return false;
        }

        #endregion

        #region .  PROTECTED/PUBLIC Methods  .

        /// <summary>
        /// Copies import fields onto _occasionalBeneficiary, which must already be set, adding
        /// rejects as it goes; rejects do not stop the copy. The result reflects only the entity's
        /// own IsValid check, so it can be true even after rejects were added.
        /// </summary>
        protected bool ExtractOccasionalBeneficiary()
        {
            string newValue;

            _occasionalBeneficiary.TransactionType = _properties.TransactionType;
            _occasionalBeneficiary.Description = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryDescription",
                                                                                           _occasionalBeneficiary.Description);
            // A missing description is rejected, but the remaining fields are still read.
            if (string.IsNullOrEmpty(_occasionalBeneficiary.Description))
                _processor.AddReject((int)CoreRejectCode.MandatoryFieldValueMissing, "ImpExp_OccasionalBeneficiaryDescription");

            // Through GetProperty, a blank import value in a non-Create mode does not overwrite
            // the stored code.
            if (GetProperty("ImpExp_OccasionalBeneficiaryCorpIDCode", _occasionalBeneficiary.CorpIDCode, out newValue))
                _occasionalBeneficiary.CorpIDCode = newValue;

            // The type is read as int and narrowed to short. Type and identifier stay in locals so
            // that they reach the entity only when CheckIdentifier allows it.
            short idType = (short)_integrationStructure.GetIntFieldValue("ImpExp_OccasionalBeneficiaryIdentifierType",
                                                                         (int)_occasionalBeneficiary.AdditionalIdentifierType);
            string identifier = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryIdentifier",
                                                                         _occasionalBeneficiary.AdditionalIdentifier);
            // A negative result means the pair passed; otherwise the result is a reject code.
            // MandatoryFieldValueMissing keeps the type and blames the identifier field, while any
            // other code blames the type field and stores neither value.
            int checkIdentifierResult = TransferThirdPartyImportProcessor.CheckIdentifier(idType, identifier);
            if (checkIdentifierResult < 0)
            {
                _occasionalBeneficiary.AdditionalIdentifierType = idType;
                _occasionalBeneficiary.AdditionalIdentifier = identifier;
            }
            else if (checkIdentifierResult == (int)CoreRejectCode.MandatoryFieldValueMissing)
            {
                _occasionalBeneficiary.AdditionalIdentifierType = idType;
                _processor.AddReject(checkIdentifierResult, "ImpExp_OccasionalBeneficiaryIdentifier");
            }
            else
                _processor.AddReject(checkIdentifierResult, "ImpExp_OccasionalBeneficiaryIdentifierType");

            // Checks the values now on the entity, so it also applies when the branches above did
            // not take the identifier from the import and the stored one is empty.
            if (_occasionalBeneficiary.AdditionalIdentifierType != 0 && string.IsNullOrEmpty(_occasionalBeneficiary.AdditionalIdentifier))
                _processor.AddReject((int)CoreRejectCode.MandatoryFieldValueMissing, "ImpExp_OccasionalBeneficiaryIdentifier");

            _occasionalBeneficiary.ResidentFlag = _integrationStructure.GetBooleanFieldValue("ImpExp_OccasionalBeneficiaryResidentFlag",
                                                                                             _occasionalBeneficiary.ResidentFlag);

            // Address fields are assigned directly, without GetProperty's blank check.
            _occasionalBeneficiary.Address.StreetAddress1 = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryAddress1",
                                                                                                     _occasionalBeneficiary.Address.StreetAddress1);
            _occasionalBeneficiary.Address.StreetAddress2 = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryAddress2",
                                                                                                     _occasionalBeneficiary.Address.StreetAddress2);
            _occasionalBeneficiary.Address.CityZip = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryAddress3",
                                                                                              _occasionalBeneficiary.Address.CityZip);
            _occasionalBeneficiary.Address.Area = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryProvince",
                                                                                           _occasionalBeneficiary.Address.Area);
            _occasionalBeneficiary.Address.CountryCode = _integrationStructure.GetStringFieldValue("ImpExp_OccasionalBeneficiaryCountryCode",
                                                                                                  _occasionalBeneficiary.Address.CountryCode);

            if (_occasionalBeneficiary.IsValid() == EntityValidationStatus.Valid)
                return true;

            return false;
        }

        #endregion

        #region .  PROTECTED/PUBLIC Methods PROCESS Procedures  .

        /// <summary>
        /// Create builds a new entity. Every other mode loads the existing one using the
        /// transaction number, type and site from the properties, and returns false when none is
        /// found. Only Update copies import fields onto the loaded entity; the other modes return
        /// true with it unchanged.
        /// </summary>
        protected bool ProcessFields(ImportMode mode)
        {
            switch (mode)
            {
                case ImportMode.Create: return CreateOccasionalThirdParty();
                default:
                    _occasionalBeneficiary = _occTHPmanager.SearchByTrnNumber(_properties.TransactionNumber, _properties.TransactionType, _properties.TransactionSiteNumber);
                    if (_occasionalBeneficiary == null)
                        return false;

                    // These are the same flags CreateOccasionalThirdParty sets on a new instance,
                    // so both paths assign fields under the same settings.
                    _occasionalBeneficiary.AssignInvalidValue = false;
                    _occasionalBeneficiary.ForceAssignSamePropertyValue = true;

                    if (mode == ImportMode.Update)
                        return ExtractOccasionalBeneficiary();
                    break;
            }

            return true;
        }

        public BeneficiaryOccasionalThirdParty OccasionalBeneficiary
        {
            get { return _occasionalBeneficiary; }
        }

        /// <summary>
        /// Public entry that skips PerformProcess's null checks. Only the transaction number is set
        /// here, because TransactionType is set inside ExtractOccasionalBeneficiary.
        /// </summary>
        public bool CreateOccasionalThirdParty()
        {
            _occasionalBeneficiary = _occTHPmanager.NewInstance();
            _occasionalBeneficiary.AssignInvalidValue = false;
            _occasionalBeneficiary.ForceAssignSamePropertyValue = true;
            _occasionalBeneficiary.TransactionNumber = _properties.TransactionNumber;
            return ExtractOccasionalBeneficiary();
        }

        /// <summary>
        /// Returns false without touching the entity when the import structure or the processor is
        /// null.
        /// </summary>
        public bool PerformProcess(ImportMode importMode)
        {
            if ((_integrationStructure == null) || (_processor == null))
                return false;

            return ProcessFields(importMode);
        }

        /// <summary>
        /// Delegates to the manager; the entity reference held here is not cleared.
        /// </summary>
        public void RejectAllChanges()
        {
            _occTHPmanager.RejectAllChanges();
        }

        /// <summary>
        /// Call after PerformProcess: each validation error on the entity becomes one reject. An
        /// error code missing from the code map throws KeyNotFoundException, and an unmapped
        /// property name yields a null field name.
        /// </summary>
        public void StoreRejects()
        {
            if (_occasionalBeneficiary == null)
                return;

            List<EntityValidationErrorInfo> errorList = _occasionalBeneficiary.GetErrors();
            foreach (EntityValidationErrorInfo error in errorList)
                _processor.AddReject((int)_occBeneficiaryTHPErrorCodes[(OccasionalThirdPartyErrorCode)error.propertyErrorCode],
                                     _occThirdPartyFields[error.PropertyName]);
        }

        #endregion
    }
}
