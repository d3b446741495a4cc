namespace Sage.Eb.SolviVan.MTiersSoap {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="MTiersSoap.ISMTiers")]
    public interface ISMTiers {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigByLigneParcPivotIdResponse")]
        MElementConfigs GetElementConfigByLigneParcPivotId(long pivotid, TypeElementConfigEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigByLigneParcPivotIdResponse")]
        System.Threading.Tasks.Task<MElementConfigs> GetElementConfigByLigneParcPivotIdAsync(long pivotid, TypeElementConfigEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddElementConfig", ReplyAction="http://tempuri.org/ISMTiers/AddElementConfigResponse")]
        CrudTiersResult AddElementConfig(MElementConfig newelementconfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddElementConfig", ReplyAction="http://tempuri.org/ISMTiers/AddElementConfigResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddElementConfigAsync(MElementConfig newelementconfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteElementConfig", ReplyAction="http://tempuri.org/ISMTiers/DeleteElementConfigResponse")]
        CrudTiersResult DeleteElementConfig(MElementConfig elementconfigtodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteElementConfig", ReplyAction="http://tempuri.org/ISMTiers/DeleteElementConfigResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> DeleteElementConfigAsync(MElementConfig elementconfigtodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyElementConfig", ReplyAction="http://tempuri.org/ISMTiers/ModifyElementConfigResponse")]
        CrudTiersResult ModifyElementConfig(MElementConfig modifiedelementconfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyElementConfig", ReplyAction="http://tempuri.org/ISMTiers/ModifyElementConfigResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyElementConfigAsync(MElementConfig modifiedelementconfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementByPivotIdResponse")]
        CrudTiersResult ReferencementByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementByPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReferencementByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySiId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySiIdResponse")]
        CrudTiersResult ReferencementBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySiId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySiIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySerial", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySerialResponse")]
        CrudTiersResult ReferencementBySerial(string serial);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySerial", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySerialResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySerialAsync(string serial);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySerialTiersUnknow", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySerialTiersUnknowResponse")]
        CrudTiersResult ReferencementBySerialTiersUnknow(string serial, long tierspivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementBySerialTiersUnknow", ReplyAction="http://tempuri.org/ISMTiers/ReferencementBySerialTiersUnknowResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySerialTiersUnknowAsync(string serial, long tierspivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementByPivotIdResponse")]
        CrudTiersResult ReabonnementByPivotId(long pivotid, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementByPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementByPivotIdAsync(long pivotid, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementByPivotIdWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementByPivotIdWithStrucResponse")]
        CrudTiersResult ReabonnementByPivotIdWithStruc(long pivotid, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementByPivotIdWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementByPivotIdWithStrucResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementByPivotIdWithStrucAsync(long pivotid, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySiId", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySiIdResponse")]
        CrudTiersResult ReabonnementBySiId(string siid, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySiId", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySiIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySiIdAsync(string siid, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySiIdWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySiIdWithStrucResponse")]
        CrudTiersResult ReabonnementBySiIdWithStruc(string siid, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySiIdWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySiIdWithStrucResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySiIdWithStrucAsync(string siid, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySerial", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySerialResponse")]
        CrudTiersResult ReabonnementBySerial(string serial, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySerial", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySerialResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySerialAsync(string serial, MotifAbandon motifabandon);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySerialWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySerialWithStrucResponse")]
        CrudTiersResult ReabonnementBySerialWithStruc(string serial, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReabonnementBySerialWithStruc", ReplyAction="http://tempuri.org/ISMTiers/ReabonnementBySerialWithStrucResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySerialWithStrucAsync(string serial, MLigneParcReab ligneparcreab);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteByPivotId", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteByPivotIdResponse")]
        CrudTiersResult[] MAJGratuiteByPivotId(long[] listPivotId, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteByPivotId", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteByPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteByPivotIdAsync(long[] listPivotId, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteBySiId", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteBySiIdResponse")]
        CrudTiersResult[] MAJGratuiteBySiId(string[] listSiId, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteBySiId", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteBySiIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteBySiIdAsync(string[] listSiId, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteBySerial", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteBySerialResponse")]
        CrudTiersResult[] MAJGratuiteBySerial(string[] listSerial, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJGratuiteBySerial", ReplyAction="http://tempuri.org/ISMTiers/MAJGratuiteBySerialResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteBySerialAsync(string[] listSerial, string acteur);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ActivationByLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ActivationByLigneParcResponse")]
        CrudTiersResult ActivationByLigneParc(MLigneParc modifiedligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ActivationByLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ActivationByLigneParcResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ActivationByLigneParcAsync(MLigneParc modifiedligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AttributionCleActivationByLigneParc", ReplyAction="http://tempuri.org/ISMTiers/AttributionCleActivationByLigneParcResponse")]
        CrudTiersResult AttributionCleActivationByLigneParc(MLigneParc modifiedligneparc, string cleActivation);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AttributionCleActivationByLigneParc", ReplyAction="http://tempuri.org/ISMTiers/AttributionCleActivationByLigneParcResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AttributionCleActivationByLigneParcAsync(MLigneParc modifiedligneparc, string cleActivation);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementECByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementECByTiersPivotIdResponse")]
        CrudTiersResult[] ReferencementECByTiersPivotId(long tiersPivotId, string passPhrase, string[] listReference);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ReferencementECByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ReferencementECByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ReferencementECByTiersPivotIdAsync(long tiersPivotId, string passPhrase, string[] listReference);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJLifeTimeEtatByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/MAJLifeTimeEtatByLigneParcPivotIdResponse")]
        CrudTiersResult MAJLifeTimeEtatByLigneParcPivotId(long pivotId, LifeTimeEtat lifeTimeEtat);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/MAJLifeTimeEtatByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/MAJLifeTimeEtatByLigneParcPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> MAJLifeTimeEtatByLigneParcPivotIdAsync(long pivotId, LifeTimeEtat lifeTimeEtat);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddLigneParc", ReplyAction="http://tempuri.org/ISMTiers/AddLigneParcResponse")]
        CrudTiersResult AddLigneParc(MLigneParc newligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddLigneParc", ReplyAction="http://tempuri.org/ISMTiers/AddLigneParcResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddLigneParcAsync(MLigneParc newligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ModifyLigneParcResponse")]
        CrudTiersResult ModifyLigneParc(MLigneParc modifiedligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ModifyLigneParcResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyLigneParcAsync(MLigneParc modifiedligneparc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActiveByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActiveByPivotIdResponse")]
        MPosteActive GetPosteActiveByPivotId(long pivotid, TypePosteActiveEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActiveByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActiveByPivotIdResponse")]
        System.Threading.Tasks.Task<MPosteActive> GetPosteActiveByPivotIdAsync(long pivotid, TypePosteActiveEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActiveBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActiveBySiIdResponse")]
        MPosteActive GetPosteActiveBySiId(string siid, TypePosteActiveEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActiveBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActiveBySiIdResponse")]
        System.Threading.Tasks.Task<MPosteActive> GetPosteActiveBySiIdAsync(string siid, TypePosteActiveEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActivesByMachineId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActivesByMachineIdResponse")]
        MPosteActive[] GetPosteActivesByMachineId(string machineid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActivesByMachineId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActivesByMachineIdResponse")]
        System.Threading.Tasks.Task<MPosteActive[]> GetPosteActivesByMachineIdAsync(string machineid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActivesByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActivesByLigneParcPivotIdResponse")]
        MPosteActive[] GetPosteActivesByLigneParcPivotId(long ligneparcpivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPosteActivesByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetPosteActivesByLigneParcPivotIdResponse")]
        System.Threading.Tasks.Task<MPosteActive[]> GetPosteActivesByLigneParcPivotIdAsync(long ligneparcpivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByLigneParcPivotIdResponse")]
        MNumeroSerie[] GetNumeroSerieByLigneParcPivotId(long ligneparcpivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByLigneParcPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByLigneParcPivotIdResponse")]
        System.Threading.Tasks.Task<MNumeroSerie[]> GetNumeroSerieByLigneParcPivotIdAsync(long ligneparcpivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByPivotIdResponse")]
        MNumeroSerie GetNumeroSerieByPivotId(long pivotid, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByPivotIdResponse")]
        System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByPivotIdAsync(long pivotid, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieBySiIdResponse")]
        MNumeroSerie GetNumeroSerieBySiId(string siid, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieBySiIdResponse")]
        System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieBySiIdAsync(string siid, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByCodeSecretPOSAResponse")]
        MNumeroSerie GetNumeroSerieByCodeSecretPOSA(string codeSecretPOSA, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByCodeSecretPOSAResponse")]
        System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByCodeSecretPOSAAsync(string codeSecretPOSA, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByNumeroSerieResponse")]
        MNumeroSerie GetNumeroSerieByNumeroSerie(string numeroSerie, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetNumeroSerieByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetNumeroSerieByNumeroSerieResponse")]
        System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByNumeroSerieAsync(string numeroSerie, TypeNumeroSerieEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/ModifyNumeroSerieResponse")]
        CrudTiersResult ModifyNumeroSerie(MNumeroSerie numeroserie);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/ModifyNumeroSerieResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyNumeroSerieAsync(MNumeroSerie numeroserie);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/InitializeCodeSecretPOSAByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/InitializeCodeSecretPOSAByNumeroSerieResponse")]
        CrudTiersResult InitializeCodeSecretPOSAByNumeroSerie(string numeroSerie, string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/InitializeCodeSecretPOSAByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/InitializeCodeSecretPOSAByNumeroSerieResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> InitializeCodeSecretPOSAByNumeroSerieAsync(string numeroSerie, string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByCodeSecretPOSAResponse")]
        CrudTiersResult ConsumeByCodeSecretPOSA(string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByCodeSecretPOSAResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ConsumeByCodeSecretPOSAAsync(string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIdCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIdCodeSecretPOSAResponse")]
        CrudTiersResult ConsumeByLigneParcPivotIdCodeSecretPOSA(long ligneParcPivotId, string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIdCodeSecretPOSA", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIdCodeSecretPOSAResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ConsumeByLigneParcPivotIdCodeSecretPOSAAsync(long ligneParcPivotId, string codeSecretPOSA);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotID", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIDResponse")]
        CrudTiersResult ConsumeByLigneParcPivotID(long ligneParcPivotID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotID", ReplyAction="http://tempuri.org/ISMTiers/ConsumeByLigneParcPivotIDResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ConsumeByLigneParcPivotIDAsync(long ligneParcPivotID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddPosteActive", ReplyAction="http://tempuri.org/ISMTiers/AddPosteActiveResponse")]
        CrudTiersResult AddPosteActive(MPosteActive posteactive);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddPosteActive", ReplyAction="http://tempuri.org/ISMTiers/AddPosteActiveResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddPosteActiveAsync(MPosteActive posteactive);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyPosteActiveByMachineId", ReplyAction="http://tempuri.org/ISMTiers/ModifyPosteActiveByMachineIdResponse")]
        CrudTiersResult ModifyPosteActiveByMachineId(string machineid, MPosteActive posteactive);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyPosteActiveByMachineId", ReplyAction="http://tempuri.org/ISMTiers/ModifyPosteActiveByMachineIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyPosteActiveByMachineIdAsync(string machineid, MPosteActive posteactive);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementByPivotIdResponse")]
        MAgrement GetAgrementByPivotId(long pivotid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementByPivotIdResponse")]
        System.Threading.Tasks.Task<MAgrement> GetAgrementByPivotIdAsync(long pivotid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementBySiIdResponse")]
        MAgrement GetAgrementBySiId(string siid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementBySiIdResponse")]
        System.Threading.Tasks.Task<MAgrement> GetAgrementBySiIdAsync(string siid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssociePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssociePivotIdResponse")]
        MAgrements GetAgrementsByPartenaireAssociePivotId(long pivotid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssociePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssociePivotIdResponse")]
        System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssociePivotIdAsync(long pivotid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieSiId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieSiIdResponse")]
        MAgrements GetAgrementsByPartenaireAssocieSiId(string siid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieSiId", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieSiIdResponse")]
        System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssocieSiIdAsync(string siid, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieCode", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieCodeResponse")]
        MAgrements GetAgrementsByPartenaireAssocieCode(string code, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieCode", ReplyAction="http://tempuri.org/ISMTiers/GetAgrementsByPartenaireAssocieCodeResponse")]
        System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssocieCodeAsync(string code, TypeAgrementEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypePartenariatByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTypePartenariatByPivotIdResponse")]
        MTypePartenariat GetTypePartenariatByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypePartenariatByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTypePartenariatByPivotIdResponse")]
        System.Threading.Tasks.Task<MTypePartenariat> GetTypePartenariatByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypePartenariatBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTypePartenariatBySiIdResponse")]
        MTypePartenariat GetTypePartenariatBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypePartenariatBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTypePartenariatBySiIdResponse")]
        System.Threading.Tasks.Task<MTypePartenariat> GetTypePartenariatBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetenceByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetenceByPivotIdResponse")]
        MCompetence GetCompetenceByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetenceByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetenceByPivotIdResponse")]
        System.Threading.Tasks.Task<MCompetence> GetCompetenceByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetenceBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetenceBySiIdResponse")]
        MCompetence GetCompetenceBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetenceBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetenceBySiIdResponse")]
        System.Threading.Tasks.Task<MCompetence> GetCompetenceBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurPivotIdResponse")]
        MCompetences GetCompetencesByInterlocuteurPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurPivotIdResponse")]
        System.Threading.Tasks.Task<MCompetences> GetCompetencesByInterlocuteurPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurSiIdResponse")]
        MCompetences GetCompetencesByInterlocuteurSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetCompetencesByInterlocuteurSiIdResponse")]
        System.Threading.Tasks.Task<MCompetences> GetCompetencesByInterlocuteurSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionByPivotIdResponse")]
        MConnexion GetConnexionByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionByPivotIdResponse")]
        System.Threading.Tasks.Task<MConnexion> GetConnexionByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionBySiIdResponse")]
        MConnexion GetConnexionBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionBySiIdResponse")]
        System.Threading.Tasks.Task<MConnexion> GetConnexionBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionsBySourcePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionsBySourcePivotIdResponse")]
        MConnexions GetConnexionsBySourcePivotId(long sourcePivotId, TypeConnexion ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionsBySourcePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionsBySourcePivotIdResponse")]
        System.Threading.Tasks.Task<MConnexions> GetConnexionsBySourcePivotIdAsync(long sourcePivotId, TypeConnexion ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionsByCiblePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionsByCiblePivotIdResponse")]
        MConnexions GetConnexionsByCiblePivotId(long ciblePivotId, TypeConnexion ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetConnexionsByCiblePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetConnexionsByCiblePivotIdResponse")]
        System.Threading.Tasks.Task<MConnexions> GetConnexionsByCiblePivotIdAsync(long ciblePivotId, TypeConnexion ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetJournalRefByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetJournalRefByPivotIdResponse")]
        MJournalRef GetJournalRefByPivotId(long pivotid, TypeJournalRefEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetJournalRefByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetJournalRefByPivotIdResponse")]
        System.Threading.Tasks.Task<MJournalRef> GetJournalRefByPivotIdAsync(long pivotid, TypeJournalRefEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddJournalRef", ReplyAction="http://tempuri.org/ISMTiers/AddJournalRefResponse")]
        CrudTiersResult AddJournalRef(MJournalRef newjournalref);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddJournalRef", ReplyAction="http://tempuri.org/ISMTiers/AddJournalRefResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddJournalRefAsync(MJournalRef newjournalref);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndiceByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndiceByPivotIdResponse")]
        MCodeIndice GetCodeIndiceByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndiceByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndiceByPivotIdResponse")]
        System.Threading.Tasks.Task<MCodeIndice> GetCodeIndiceByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndicesByCode", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndicesByCodeResponse")]
        MCodeIndices GetCodeIndicesByCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndicesByCode", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndicesByCodeResponse")]
        System.Threading.Tasks.Task<MCodeIndices> GetCodeIndicesByCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndiceByDate", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndiceByDateResponse")]
        MCodeIndice GetCodeIndiceByDate(string code, System.DateTime date);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCodeIndiceByDate", ReplyAction="http://tempuri.org/ISMTiers/GetCodeIndiceByDateResponse")]
        System.Threading.Tasks.Task<MCodeIndice> GetCodeIndiceByDateAsync(string code, System.DateTime date);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationByPivotIdResponse")]
        MCertification GetCertificationByPivotId(long pivotid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationByPivotIdResponse")]
        System.Threading.Tasks.Task<MCertification> GetCertificationByPivotIdAsync(long pivotid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationBySiIdResponse")]
        MCertification GetCertificationBySiId(string siid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationBySiIdResponse")]
        System.Threading.Tasks.Task<MCertification> GetCertificationBySiIdAsync(string siid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurPivotIdResponse")]
        MCertifications GetCertificationsByInterlocuteurPivotId(long pivotid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurPivotIdResponse")]
        System.Threading.Tasks.Task<MCertifications> GetCertificationsByInterlocuteurPivotIdAsync(long pivotid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurSiIdResponse")]
        MCertifications GetCertificationsByInterlocuteurSiId(string siid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetCertificationsByInterlocuteurSiIdResponse")]
        System.Threading.Tasks.Task<MCertifications> GetCertificationsByInterlocuteurSiIdAsync(string siid, TypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypeCertificationByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTypeCertificationByPivotIdResponse")]
        MTypeCertification GetTypeCertificationByPivotId(long pivotid, TypeTypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypeCertificationByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTypeCertificationByPivotIdResponse")]
        System.Threading.Tasks.Task<MTypeCertification> GetTypeCertificationByPivotIdAsync(long pivotid, TypeTypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypeCertificationBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTypeCertificationBySiIdResponse")]
        MTypeCertification GetTypeCertificationBySiId(string siid, TypeTypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTypeCertificationBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTypeCertificationBySiIdResponse")]
        System.Threading.Tasks.Task<MTypeCertification> GetTypeCertificationBySiIdAsync(string siid, TypeTypeCertificationEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetSubscriptionByDate", ReplyAction="http://tempuri.org/ISMTiers/GetSubscriptionByDateResponse")]
        MCustomers GetSubscriptionByDate(System.DateTime dateDebut, string dateFin, bool init, string Target, int page, int pagesize);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetSubscriptionByDate", ReplyAction="http://tempuri.org/ISMTiers/GetSubscriptionByDateResponse")]
        System.Threading.Tasks.Task<MCustomers> GetSubscriptionByDateAsync(System.DateTime dateDebut, string dateFin, bool init, string Target, int page, int pagesize);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha3", ReplyAction="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha3Response")]
        Pays GetPaysByCodeAlpha3(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha3", ReplyAction="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha3Response")]
        System.Threading.Tasks.Task<Pays> GetPaysByCodeAlpha3Async(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha2", ReplyAction="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha2Response")]
        Pays GetPaysByCodeAlpha2(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha2", ReplyAction="http://tempuri.org/ISMTiers/GetPaysByCodeAlpha2Response")]
        System.Threading.Tasks.Task<Pays> GetPaysByCodeAlpha2Async(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/FindPaysByName", ReplyAction="http://tempuri.org/ISMTiers/FindPaysByNameResponse")]
        Pays FindPaysByName(string name);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/FindPaysByName", ReplyAction="http://tempuri.org/ISMTiers/FindPaysByNameResponse")]
        System.Threading.Tasks.Task<Pays> FindPaysByNameAsync(string name);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllPays", ReplyAction="http://tempuri.org/ISMTiers/GetAllPaysResponse")]
        Pays[] GetAllPays();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllPays", ReplyAction="http://tempuri.org/ISMTiers/GetAllPaysResponse")]
        System.Threading.Tasks.Task<Pays[]> GetAllPaysAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentANI", ReplyAction="http://tempuri.org/ISMTiers/GetIdentANIResponse")]
        SVIObject GetIdentANI(string NumTel);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentANI", ReplyAction="http://tempuri.org/ISMTiers/GetIdentANIResponse")]
        System.Threading.Tasks.Task<SVIObject> GetIdentANIAsync(string NumTel);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentNumClient", ReplyAction="http://tempuri.org/ISMTiers/GetIdentNumClientResponse")]
        SVIObject GetIdentNumClient(string IdClient);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentNumClient", ReplyAction="http://tempuri.org/ISMTiers/GetIdentNumClientResponse")]
        System.Threading.Tasks.Task<SVIObject> GetIdentNumClientAsync(string IdClient);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentANISales", ReplyAction="http://tempuri.org/ISMTiers/GetIdentANISalesResponse")]
        SVISalesObject GetIdentANISales(string NumTel);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentANISales", ReplyAction="http://tempuri.org/ISMTiers/GetIdentANISalesResponse")]
        System.Threading.Tasks.Task<SVISalesObject> GetIdentANISalesAsync(string NumTel);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentNumClientSales", ReplyAction="http://tempuri.org/ISMTiers/GetIdentNumClientSalesResponse")]
        SVISalesObject GetIdentNumClientSales(string IdClient);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIdentNumClientSales", ReplyAction="http://tempuri.org/ISMTiers/GetIdentNumClientSalesResponse")]
        System.Threading.Tasks.Task<SVISalesObject> GetIdentNumClientSalesAsync(string IdClient);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/SearchExistingTiers", ReplyAction="http://tempuri.org/ISMTiers/SearchExistingTiersResponse")]
        SearchTiersResult SearchExistingTiers(MTiers tiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/SearchExistingTiers", ReplyAction="http://tempuri.org/ISMTiers/SearchExistingTiersResponse")]
        System.Threading.Tasks.Task<SearchTiersResult> SearchExistingTiersAsync(MTiers tiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetListTiersError", ReplyAction="http://tempuri.org/ISMTiers/GetListTiersErrorResponse")]
        ListTiersError GetListTiersError();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetListTiersError", ReplyAction="http://tempuri.org/ISMTiers/GetListTiersErrorResponse")]
        System.Threading.Tasks.Task<ListTiersError> GetListTiersErrorAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/Ping", ReplyAction="http://tempuri.org/ISMTiers/PingResponse")]
        string Ping(string pingString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/Ping", ReplyAction="http://tempuri.org/ISMTiers/PingResponse")]
        System.Threading.Tasks.Task<string> PingAsync(string pingString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTiers", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTiersResponse")]
        MTiers GetTiersByTiersCodeTiers(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTiers", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTiersResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeTiersAsync(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeResponse")]
        MTiers GetTiersByTiersCode(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeAsync(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeIsis", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeIsisResponse")]
        MTiers GetTiersByTiersCodeIsis(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeIsis", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeIsisResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeIsisAsync(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeCiel", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeCielResponse")]
        MTiers GetTiersByTiersCodeCiel(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeCiel", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeCielResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeCielAsync(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTransco", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTranscoResponse")]
        MTiers GetTiersByTiersCodeTransco(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTransco", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByTiersCodeTranscoResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeTranscoAsync(string code, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByPivotIdResponse")]
        MTiers GetTiersByPivotId(long pivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByPivotIdResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByPivotIdAsync(long pivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersBySiIdResponse")]
        MTiers GetTiersBySiId(string siid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersBySiIdResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersBySiIdAsync(string siid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByPhone", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByPhoneResponse")]
        MTiers GetTiersByPhone(string phone, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByPhone", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByPhoneResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByPhoneAsync(string phone, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByMail", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByMailResponse")]
        MTiers GetTiersByMail(string mail, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByMail", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByMailResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByMailAsync(string mail, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByNumeroSerieResponse")]
        MTiers GetTiersByNumeroSerie(string serial, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByNumeroSerieResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersByNumeroSerieAsync(string serial, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersBySiret", ReplyAction="http://tempuri.org/ISMTiers/GetTiersBySiretResponse")]
        MTiers GetTiersBySiret(string siret, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersBySiret", ReplyAction="http://tempuri.org/ISMTiers/GetTiersBySiretResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersBySiretAsync(string siret, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersListBySiret", ReplyAction="http://tempuri.org/ISMTiers/GetTiersListBySiretResponse")]
        MTiers[] GetTiersListBySiret(string siret, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersListBySiret", ReplyAction="http://tempuri.org/ISMTiers/GetTiersListBySiretResponse")]
        System.Threading.Tasks.Task<MTiers[]> GetTiersListBySiretAsync(string siret, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByDateModification", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByDateModificationResponse")]
        MTiers[] GetTiersByDateModification(System.DateTime superiororegaldatepivot, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersByDateModification", ReplyAction="http://tempuri.org/ISMTiers/GetTiersByDateModificationResponse")]
        System.Threading.Tasks.Task<MTiers[]> GetTiersByDateModificationAsync(System.DateTime superiororegaldatepivot, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandTiers", ReplyAction="http://tempuri.org/ISMTiers/ExpandTiersResponse")]
        MTiers ExpandTiers(MTiers tiers, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandTiers", ReplyAction="http://tempuri.org/ISMTiers/ExpandTiersResponse")]
        System.Threading.Tasks.Task<MTiers> ExpandTiersAsync(MTiers tiers, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromAdress", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromAdressResponse")]
        MTiers GetTiersParentFromAdress(MAdresse adresse, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromAdress", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromAdressResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromAdressAsync(MAdresse adresse, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromAdressPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromAdressPivotIdResponse")]
        MTiers GetTiersParentFromAdressPivotId(long adressepivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromAdressPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromAdressPivotIdResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromAdressPivotIdAsync(long adressepivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteur", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurResponse")]
        MTiers GetTiersParentFromInterlocuteur(MInterlocuteur interlocuteur, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteur", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurAsync(MInterlocuteur interlocuteur, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersDetenteurbyTiersMaintenancePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersDetenteurbyTiersMaintenancePivotIdResponse")]
        MTiers[] GetTiersDetenteurbyTiersMaintenancePivotId(long tiersMaintenancePivotId, string raisonSociale);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersDetenteurbyTiersMaintenancePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersDetenteurbyTiersMaintenancePivotIdResponse")]
        System.Threading.Tasks.Task<MTiers[]> GetTiersDetenteurbyTiersMaintenancePivotIdAsync(long tiersMaintenancePivotId, string raisonSociale);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPivotIdResponse")]
        MTiers GetTiersParentFromInterlocuteurPivotId(long interlocuteurpivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPivotIdResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurPivotIdAsync(long interlocuteurpivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPhone", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPhoneResponse")]
        MTiers GetTiersParentFromInterlocuteurPhone(string phone, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPhone", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromInterlocuteurPhoneResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurPhoneAsync(string phone, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromIBan", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromIBanResponse")]
        MTiers GetTiersParentFromIBan(MIban iban, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromIBan", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromIBanResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromIBanAsync(MIban iban, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromIBanPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromIBanPivotIdResponse")]
        MTiers GetTiersParentFromIBanPivotId(long ibanpivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersParentFromIBanPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersParentFromIBanPivotIdResponse")]
        System.Threading.Tasks.Task<MTiers> GetTiersParentFromIBanPivotIdAsync(long ibanpivotid, TypeTiersEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/IsSameTiers", ReplyAction="http://tempuri.org/ISMTiers/IsSameTiersResponse")]
        bool IsSameTiers(MTiers oldTiers, MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/IsSameTiers", ReplyAction="http://tempuri.org/ISMTiers/IsSameTiersResponse")]
        System.Threading.Tasks.Task<bool> IsSameTiersAsync(MTiers oldTiers, MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByPivotIdResponse")]
        MTiersTransco GetTiersTranscoByPivotId(long pivotid, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByPivotIdResponse")]
        System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoByPivotIdAsync(long pivotid, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoBySiIdResponse")]
        MTiersTransco GetTiersTranscoBySiId(string siid, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoBySiIdResponse")]
        System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoBySiIdAsync(string siid, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeTiers", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeTiersResponse")]
        MTiersTranscos GetTiersTranscoByCodeTiers(string code, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeTiers", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeTiersResponse")]
        System.Threading.Tasks.Task<MTiersTranscos> GetTiersTranscoByCodeTiersAsync(string code, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeIsis", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeIsisResponse")]
        MTiersTransco GetTiersTranscoByCodeIsis(string code, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeIsis", ReplyAction="http://tempuri.org/ISMTiers/GetTiersTranscoByCodeIsisResponse")]
        System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoByCodeIsisAsync(string code, TypeTiersTranscoEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressByPivotIdResponse")]
        MAdresse GetAdressByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressByPivotIdResponse")]
        System.Threading.Tasks.Task<MAdresse> GetAdressByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressBySiIdResponse")]
        MAdresse GetAdressBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressBySiIdResponse")]
        System.Threading.Tasks.Task<MAdresse> GetAdressBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersPivotIdResponse")]
        MAdresses GetAdressesByTiersPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersSiIdResponse")]
        MAdresses GetAdressesByTiersSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersSiIdResponse")]
        System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersCodeResponse")]
        MAdresses GetAdressesByTiersCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAdressesByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetAdressesByTiersCodeResponse")]
        System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdResponse")]
        MInterlocuteur GetInterlocuteurByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdExpandResponse")]
        MInterlocuteur GetInterlocuteurByPivotIdExpand(long pivotid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPivotIdExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPivotIdExpandAsync(long pivotid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdResponse")]
        MInterlocuteur GetInterlocuteurBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdExpandResponse")]
        MInterlocuteur GetInterlocuteurBySiIdExpand(string siid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurBySiIdExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurBySiIdExpandAsync(string siid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByMail", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByMailResponse")]
        MInterlocuteur GetInterlocuteurByMail(string mail);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByMail", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByMailResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByMailAsync(string mail);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByMailExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByMailExpandResponse")]
        MInterlocuteur GetInterlocuteurByMailExpand(string mail, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByMailExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByMailExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByMailExpandAsync(string mail, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPhone", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneResponse")]
        MInterlocuteur GetInterlocuteurByPhone(string phone);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPhone", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPhoneAsync(string phone);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneExpandResponse")]
        MInterlocuteur GetInterlocuteurByPhoneExpand(string phone, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurByPhoneExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPhoneExpandAsync(string phone, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMail", ReplyAction="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailResponse")]
        MInterlocuteur[] GetAllInterlocuteurWithTheSameMail(string mail);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMail", ReplyAction="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailResponse")]
        System.Threading.Tasks.Task<MInterlocuteur[]> GetAllInterlocuteurWithTheSameMailAsync(string mail);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailExpand", ReplyAction="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailExpandResponse")]
        MInterlocuteur[] GetAllInterlocuteurWithTheSameMailExpand(string mail, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailExpand", ReplyAction="http://tempuri.org/ISMTiers/GetAllInterlocuteurWithTheSameMailExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteur[]> GetAllInterlocuteurWithTheSameMailExpandAsync(string mail, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdResponse")]
        MInterlocuteurs GetInterlocuteursByTiersPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdExpandResponse")]
        MInterlocuteurs GetInterlocuteursByTiersPivotIdExpand(long pivotid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersPivotIdExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersPivotIdExpandAsync(long pivotid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdResponse")]
        MInterlocuteurs GetInterlocuteursByTiersSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdExpandResponse")]
        MInterlocuteurs GetInterlocuteursByTiersSiIdExpand(string siid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersSiIdExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersSiIdExpandAsync(string siid, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeResponse")]
        MInterlocuteurs GetInterlocuteursByTiersCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeExpandResponse")]
        MInterlocuteurs GetInterlocuteursByTiersCodeExpand(string code, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeExpand", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteursByTiersCodeExpandResponse")]
        System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersCodeExpandAsync(string code, TypeInterlocuteurEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRoleByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRoleByPivotIdResponse")]
        MInterlocuteurRole GetInterlocuteurRoleByPivotId(long pivotid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRoleByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRoleByPivotIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurRole> GetInterlocuteurRoleByPivotIdAsync(long pivotid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRoleBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRoleBySiIdResponse")]
        MInterlocuteurRole GetInterlocuteurRoleBySiId(string siid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRoleBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRoleBySiIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurRole> GetInterlocuteurRoleBySiIdAsync(string siid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurPivotIdResponse")]
        MInterlocuteurRoles GetInterlocuteurRolesByInterlocuteurPivotId(long pivotid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurPivotIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurRoles> GetInterlocuteurRolesByInterlocuteurPivotIdAsync(long pivotid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurSiIdResponse")]
        MInterlocuteurRoles GetInterlocuteurRolesByInterlocuteurSiId(string siid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetInterlocuteurRolesByInterlocuteurSiIdResponse")]
        System.Threading.Tasks.Task<MInterlocuteurRoles> GetInterlocuteurRolesByInterlocuteurSiIdAsync(string siid, TypeInterlocuteurRoleEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddRoleToInterlocuteur", ReplyAction="http://tempuri.org/ISMTiers/AddRoleToInterlocuteurResponse")]
        CrudTiersResult AddRoleToInterlocuteur(MInterlocuteurRole newInterlocuteurRole);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddRoleToInterlocuteur", ReplyAction="http://tempuri.org/ISMTiers/AddRoleToInterlocuteurResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddRoleToInterlocuteurAsync(MInterlocuteurRole newInterlocuteurRole);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetRoleByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetRoleByPivotIdResponse")]
        MRole GetRoleByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetRoleByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetRoleByPivotIdResponse")]
        System.Threading.Tasks.Task<MRole> GetRoleByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetRoleBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetRoleBySiIdResponse")]
        MRole GetRoleBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetRoleBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetRoleBySiIdResponse")]
        System.Threading.Tasks.Task<MRole> GetRoleBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllRoles", ReplyAction="http://tempuri.org/ISMTiers/GetAllRolesResponse")]
        MRoles GetAllRoles();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetAllRoles", ReplyAction="http://tempuri.org/ISMTiers/GetAllRolesResponse")]
        System.Threading.Tasks.Task<MRoles> GetAllRolesAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanByPivotIdResponse")]
        MIban GetIbanByPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanByPivotIdResponse")]
        System.Threading.Tasks.Task<MIban> GetIbanByPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanBySiIdResponse")]
        MIban GetIbanBySiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanBySiIdResponse")]
        System.Threading.Tasks.Task<MIban> GetIbanBySiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanPrincipalByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanPrincipalByTiersPivotIdResponse")]
        MIban GetIbanPrincipalByTiersPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbanPrincipalByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbanPrincipalByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<MIban> GetIbanPrincipalByTiersPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersPivotIdResponse")]
        MIbans GetIbansByTiersPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<MIbans> GetIbansByTiersPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersSiIdResponse")]
        MIbans GetIbansByTiersSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersSiId", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersSiIdResponse")]
        System.Threading.Tasks.Task<MIbans> GetIbansByTiersSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersCodeResponse")]
        MIbans GetIbansByTiersCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetIbansByTiersCode", ReplyAction="http://tempuri.org/ISMTiers/GetIbansByTiersCodeResponse")]
        System.Threading.Tasks.Task<MIbans> GetIbansByTiersCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddTiersOld", ReplyAction="http://tempuri.org/ISMTiers/AddTiersOldResponse")]
        CrudTiersResult AddTiersOld(MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddTiersOld", ReplyAction="http://tempuri.org/ISMTiers/AddTiersOldResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddTiersOldAsync(MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddTiers", ReplyAction="http://tempuri.org/ISMTiers/AddTiersResponse")]
        CrudTiersResult AddTiers(MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddTiers", ReplyAction="http://tempuri.org/ISMTiers/AddTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddTiersAsync(MTiers newTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyTiersOld", ReplyAction="http://tempuri.org/ISMTiers/ModifyTiersOldResponse")]
        CrudTiersResult ModifyTiersOld(MTiers modifiedTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyTiersOld", ReplyAction="http://tempuri.org/ISMTiers/ModifyTiersOldResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyTiersOldAsync(MTiers modifiedTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyTiersResponse")]
        CrudTiersResult ModifyTiers(MTiers modifiedTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> ModifyTiersAsync(MTiers modifiedTiers);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteTiersOld", ReplyAction="http://tempuri.org/ISMTiers/DeleteTiersOldResponse")]
        CrudTiersResult DeleteTiersOld(MTiers Tierstodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteTiersOld", ReplyAction="http://tempuri.org/ISMTiers/DeleteTiersOldResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> DeleteTiersOldAsync(MTiers Tierstodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteTiersResponse")]
        CrudTiersResult DeleteTiers(MTiers Tierstodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> DeleteTiersAsync(MTiers Tierstodelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewAdressesToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewAdressesToTiersResponse")]
        CrudTiersResult[] AddNewAdressesToTiers(MTiers Parent, MAdresses newAdresses);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewAdressesToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewAdressesToTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewAdressesToTiersAsync(MTiers Parent, MAdresses newAdresses);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewAdressesToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewAdressesToTiersPivotIdResponse")]
        CrudTiersResult[] AddNewAdressesToTiersPivotId(long tierspivotid, MAdresses newAdresses);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewAdressesToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewAdressesToTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewAdressesToTiersPivotIdAsync(long tierspivotid, MAdresses newAdresses);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyAdressesFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersResponse")]
        CrudTiersResult[] ModifyAdressesFromTiers(MTiers Parent, MAdresses AdressesToDModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyAdressesFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyAdressesFromTiersAsync(MTiers Parent, MAdresses AdressesToDModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersPivotIdResponse")]
        CrudTiersResult[] ModifyAdressesFromTiersPivotId(long tierspivotid, MAdresses AdressesToDModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyAdressesFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyAdressesFromTiersPivotIdAsync(long tierspivotid, MAdresses AdressesToDModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteAdressesFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersResponse")]
        CrudTiersResult[] DeleteAdressesFromTiers(MTiers Parent, MAdresses AdressesToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteAdressesFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteAdressesFromTiersAsync(MTiers Parent, MAdresses AdressesToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersPivotIdResponse")]
        CrudTiersResult[] DeleteAdressesFromTiersPivotId(long tierspivotid, MAdresses AdressesToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteAdressesFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteAdressesFromTiersPivotIdAsync(long tierspivotid, MAdresses AdressesToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersPivotIdResponse")]
        CrudTiersResult AddNewInterlocuteurPrincipalToTiersPivotId(long tierspivotid, MInterlocuteur newPrincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddNewInterlocuteurPrincipalToTiersPivotIdAsync(long tierspivotid, MInterlocuteur newPrincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersResponse")]
        CrudTiersResult AddNewInterlocuteurPrincipalToTiers(MTiers parent, MInterlocuteur newPrincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteurPrincipalToTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult> AddNewInterlocuteurPrincipalToTiersAsync(MTiers parent, MInterlocuteur newPrincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersResponse")]
        CrudTiersResult[] AddNewInterlocuteursToTiers(MTiers Parent, MInterlocuteurs newInterlocuteurs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewInterlocuteursToTiersAsync(MTiers Parent, MInterlocuteurs newInterlocuteurs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersPivotIdResponse")]
        CrudTiersResult[] AddNewInterlocuteursToTiersPivotId(long tierspivotid, MInterlocuteurs newInterlocuteurs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewInterlocuteursToTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewInterlocuteursToTiersPivotIdAsync(long tierspivotid, MInterlocuteurs newInterlocuteurs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersResponse")]
        CrudTiersResult[] ModifyInterlocuteursFromTiers(MTiers Parent, MInterlocuteurs InterlocuteursToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyInterlocuteursFromTiersAsync(MTiers Parent, MInterlocuteurs InterlocuteursToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersPivotIdResponse")]
        CrudTiersResult[] ModifyInterlocuteursFromTiersPivotId(long tierspivotid, MInterlocuteurs InterlocuteursToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyInterlocuteursFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyInterlocuteursFromTiersPivotIdAsync(long tierspivotid, MInterlocuteurs InterlocuteursToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersResponse")]
        CrudTiersResult[] DeleteInterlocuteursFromTiers(MTiers Parent, MInterlocuteurs InterlocuteursToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteInterlocuteursFromTiersAsync(MTiers Parent, MInterlocuteurs InterlocuteursToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersPivotIdResponse")]
        CrudTiersResult[] DeleteInterlocuteursFromTiersPivotId(long tierspivotid, MInterlocuteurs InterlocuteursToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteInterlocuteursFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteInterlocuteursFromTiersPivotIdAsync(long tierspivotid, MInterlocuteurs InterlocuteursToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewIbansToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewIbansToTiersResponse")]
        CrudTiersResult[] AddNewIbansToTiers(MTiers Parent, MIbans newIbans);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewIbansToTiers", ReplyAction="http://tempuri.org/ISMTiers/AddNewIbansToTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewIbansToTiersAsync(MTiers Parent, MIbans newIbans);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewIbansToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewIbansToTiersPivotIdResponse")]
        CrudTiersResult[] AddNewIbansToTiersPivotId(long tierspivotid, MIbans newIbans);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/AddNewIbansToTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/AddNewIbansToTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> AddNewIbansToTiersPivotIdAsync(long tierspivotid, MIbans newIbans);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyIbansFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyIbansFromTiersResponse")]
        CrudTiersResult[] ModifyIbansFromTiers(MTiers Parent, MIbans IbansToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyIbansFromTiers", ReplyAction="http://tempuri.org/ISMTiers/ModifyIbansFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyIbansFromTiersAsync(MTiers Parent, MIbans IbansToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyIbansFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyIbansFromTiersPivotIdResponse")]
        CrudTiersResult[] ModifyIbansFromTiersPivotId(long tierspivotid, MIbans IbansToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ModifyIbansFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/ModifyIbansFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> ModifyIbansFromTiersPivotIdAsync(long tierspivotid, MIbans IbansToModify);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteIbansFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteIbansFromTiersResponse")]
        CrudTiersResult[] DeleteIbansFromTiers(MTiers Parent, MIbans IbansToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteIbansFromTiers", ReplyAction="http://tempuri.org/ISMTiers/DeleteIbansFromTiersResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteIbansFromTiersAsync(MTiers Parent, MIbans IbansToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteIbansFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteIbansFromTiersPivotIdResponse")]
        CrudTiersResult[] DeleteIbansFromTiersPivotId(long tierspivotid, MIbans IbansToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/DeleteIbansFromTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/DeleteIbansFromTiersPivotIdResponse")]
        System.Threading.Tasks.Task<CrudTiersResult[]> DeleteIbansFromTiersPivotIdAsync(long tierspivotid, MIbans IbansToDelete);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/CreateFullTiers", ReplyAction="http://tempuri.org/ISMTiers/CreateFullTiersResponse")]
        CreateTiersResult CreateFullTiers(MTiers tiers, MInterlocuteurs interlocs, MAdresses adresses, MIbans ibans, int indiceinterlocuteurprincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/CreateFullTiers", ReplyAction="http://tempuri.org/ISMTiers/CreateFullTiersResponse")]
        System.Threading.Tasks.Task<CreateTiersResult> CreateFullTiersAsync(MTiers tiers, MInterlocuteurs interlocs, MAdresses adresses, MIbans ibans, int indiceinterlocuteurprincipal);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByPivotIdResponse")]
        MLigneParc GetLigneParcByPivotId(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByPivotIdResponse")]
        System.Threading.Tasks.Task<MLigneParc> GetLigneParcByPivotIdAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcBySiIdResponse")]
        MLigneParc GetLigneParcBySiId(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcBySiIdResponse")]
        System.Threading.Tasks.Task<MLigneParc> GetLigneParcBySiIdAsync(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetFirstLigneParcMatchWhihSerial", ReplyAction="http://tempuri.org/ISMTiers/GetFirstLigneParcMatchWhihSerialResponse")]
        MLigneParc GetFirstLigneParcMatchWhihSerial(string serial, TypeProduit typeproduit, SousTypeProduit soustypeproduit, LifeTimeEtat status, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetFirstLigneParcMatchWhihSerial", ReplyAction="http://tempuri.org/ISMTiers/GetFirstLigneParcMatchWhihSerialResponse")]
        System.Threading.Tasks.Task<MLigneParc> GetFirstLigneParcMatchWhihSerialAsync(string serial, TypeProduit typeproduit, SousTypeProduit soustypeproduit, LifeTimeEtat status, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByNumeroSerieAndTiersUnknow", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByNumeroSerieAndTiersUnknowResponse")]
        MLigneParc GetLigneParcByNumeroSerieAndTiersUnknow(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByNumeroSerieAndTiersUnknow", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByNumeroSerieAndTiersUnknowResponse")]
        System.Threading.Tasks.Task<MLigneParc> GetLigneParcByNumeroSerieAndTiersUnknowAsync(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByProduitId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByProduitIdResponse")]
        MLigneParc GetLigneParcByProduitId(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLigneParcByProduitId", ReplyAction="http://tempuri.org/ISMTiers/GetLigneParcByProduitIdResponse")]
        System.Threading.Tasks.Task<MLigneParc> GetLigneParcByProduitIdAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieResponse")]
        MLignesParcs GetLignesParcsByNumeroSerie(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieResponse")]
        System.Threading.Tasks.Task<MLignesParcs> GetLignesParcsByNumeroSerieAsync(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieInstalle", ReplyAction="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieInstalleResponse")]
        MLignesParcs GetLignesParcsByNumeroSerieInstalle(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieInstalle", ReplyAction="http://tempuri.org/ISMTiers/GetLignesParcsByNumeroSerieInstalleResponse")]
        System.Threading.Tasks.Task<MLignesParcs> GetLignesParcsByNumeroSerieInstalleAsync(string serial, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ExpandLigneParcResponse")]
        MLigneParc ExpandLigneParc(MLigneParc ligneparc, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandLigneParc", ReplyAction="http://tempuri.org/ISMTiers/ExpandLigneParcResponse")]
        System.Threading.Tasks.Task<MLigneParc> ExpandLigneParcAsync(MLigneParc ligneparc, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandParc", ReplyAction="http://tempuri.org/ISMTiers/ExpandParcResponse")]
        MParc ExpandParc(MParc parc, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandParc", ReplyAction="http://tempuri.org/ISMTiers/ExpandParcResponse")]
        System.Threading.Tasks.Task<MParc> ExpandParcAsync(MParc parc, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandParcByIds", ReplyAction="http://tempuri.org/ISMTiers/ExpandParcByIdsResponse")]
        MParc ExpandParcByIds(long[] parcIds, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/ExpandParcByIds", ReplyAction="http://tempuri.org/ISMTiers/ExpandParcByIdsResponse")]
        System.Threading.Tasks.Task<MParc> ExpandParcByIdsAsync(long[] parcIds, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersMaintenancePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersMaintenancePivotIdResponse")]
        MParc GetParcByTiersMaintenancePivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersMaintenancePivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersMaintenancePivotIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersMaintenancePivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdResponse")]
        MParc GetParcByTiersDetenteurPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdXResponse")]
        MParc GetParcByTiersDetenteurPivotIdX(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilter", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterResponse")]
        MParc GetParcByTiersDetenteurPivotIdFilter(long pivotid, string morefilter);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilter", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdFilterAsync(long pivotid, string morefilter);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterXResponse")]
        MParc GetParcByTiersDetenteurPivotIdFilterX(long pivotid, TypeLigneParcEntity ask, string morefilter);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurPivotIdFilterXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdFilterXAsync(long pivotid, TypeLigneParcEntity ask, string morefilter);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdResponse")]
        MParc GetParcByTiersDetenteurSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdXResponse")]
        MParc GetParcByTiersDetenteurSiIdX(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurSiIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurSiIdXAsync(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeResponse")]
        MParc GetParcByTiersDetenteurCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeXResponse")]
        MParc GetParcByTiersDetenteurCodeX(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersDetenteurCodeXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurCodeXAsync(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdResponse")]
        MParc GetParcByTiersRevendeurPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdXResponse")]
        MParc GetParcByTiersRevendeurPivotIdX(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurPivotIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdResponse")]
        MParc GetParcByTiersRevendeurSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdXResponse")]
        MParc GetParcByTiersRevendeurSiIdX(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurSiIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurSiIdXAsync(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeResponse")]
        MParc GetParcByTiersRevendeurCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeXResponse")]
        MParc GetParcByTiersRevendeurCodeX(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersRevendeurCodeXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurCodeXAsync(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdResponse")]
        MParc GetParcByTiersUtilisateurPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdXResponse")]
        MParc GetParcByTiersUtilisateurPivotIdX(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurPivotIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdResponse")]
        MParc GetParcByTiersUtilisateurSiId(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiId", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurSiIdAsync(string siid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdXResponse")]
        MParc GetParcByTiersUtilisateurSiIdX(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurSiIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurSiIdXAsync(string siid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeResponse")]
        MParc GetParcByTiersUtilisateurCode(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCode", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurCodeAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeXResponse")]
        MParc GetParcByTiersUtilisateurCodeX(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByTiersUtilisateurCodeXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurCodeXAsync(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdResponse")]
        MParc GetParcPartageByTiersPivotId(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdResponse")]
        System.Threading.Tasks.Task<MParc> GetParcPartageByTiersPivotIdAsync(long pivotid);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdXResponse")]
        MParc GetParcPartageByTiersPivotIdX(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdX", ReplyAction="http://tempuri.org/ISMTiers/GetParcPartageByTiersPivotIdXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcPartageByTiersPivotIdXAsync(long pivotid, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/BuildParcFromNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/BuildParcFromNumeroSerieResponse")]
        MParc BuildParcFromNumeroSerie(string serial);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/BuildParcFromNumeroSerie", ReplyAction="http://tempuri.org/ISMTiers/BuildParcFromNumeroSerieResponse")]
        System.Threading.Tasks.Task<MParc> BuildParcFromNumeroSerieAsync(string serial);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueXResponse")]
        MParc GetParcByCodeTiersHistoriqueX(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueX", ReplyAction="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueXResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByCodeTiersHistoriqueXAsync(string code, TypeLigneParcEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistorique", ReplyAction="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueResponse")]
        MParc GetParcByCodeTiersHistorique(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistorique", ReplyAction="http://tempuri.org/ISMTiers/GetParcByCodeTiersHistoriqueResponse")]
        System.Threading.Tasks.Task<MParc> GetParcByCodeTiersHistoriqueAsync(string code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigByPivotIdResponse")]
        MElementConfig GetElementConfigByPivotId(long pivotid, TypeElementConfigEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigByPivotId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigByPivotIdResponse")]
        System.Threading.Tasks.Task<MElementConfig> GetElementConfigByPivotIdAsync(long pivotid, TypeElementConfigEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigBySiIdResponse")]
        MElementConfig GetElementConfigBySiId(string siid, TypeElementConfigEntity ask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISMTiers/GetElementConfigBySiId", ReplyAction="http://tempuri.org/ISMTiers/GetElementConfigBySiIdResponse")]
        System.Threading.Tasks.Task<MElementConfig> GetElementConfigBySiIdAsync(string siid, TypeElementConfigEntity ask);
    }
}
