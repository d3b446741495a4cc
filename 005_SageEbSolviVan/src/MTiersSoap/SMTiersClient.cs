namespace Sage.Eb.SolviVan.MTiersSoap {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class SMTiersClient : System.ServiceModel.ClientBase<ISMTiers>, ISMTiers {
        
        public SMTiersClient() {
        }
        
        public SMTiersClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public SMTiersClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public SMTiersClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public SMTiersClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public MElementConfigs GetElementConfigByLigneParcPivotId(long pivotid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigByLigneParcPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MElementConfigs> GetElementConfigByLigneParcPivotIdAsync(long pivotid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigByLigneParcPivotIdAsync(pivotid, ask);
        }
        
        public CrudTiersResult AddElementConfig(MElementConfig newelementconfig) {
            return base.Channel.AddElementConfig(newelementconfig);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddElementConfigAsync(MElementConfig newelementconfig) {
            return base.Channel.AddElementConfigAsync(newelementconfig);
        }
        
        public CrudTiersResult DeleteElementConfig(MElementConfig elementconfigtodelete) {
            return base.Channel.DeleteElementConfig(elementconfigtodelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> DeleteElementConfigAsync(MElementConfig elementconfigtodelete) {
            return base.Channel.DeleteElementConfigAsync(elementconfigtodelete);
        }
        
        public CrudTiersResult ModifyElementConfig(MElementConfig modifiedelementconfig) {
            return base.Channel.ModifyElementConfig(modifiedelementconfig);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyElementConfigAsync(MElementConfig modifiedelementconfig) {
            return base.Channel.ModifyElementConfigAsync(modifiedelementconfig);
        }
        
        public CrudTiersResult ReferencementByPivotId(long pivotid) {
            return base.Channel.ReferencementByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReferencementByPivotIdAsync(long pivotid) {
            return base.Channel.ReferencementByPivotIdAsync(pivotid);
        }
        
        public CrudTiersResult ReferencementBySiId(string siid) {
            return base.Channel.ReferencementBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySiIdAsync(string siid) {
            return base.Channel.ReferencementBySiIdAsync(siid);
        }
        
        public CrudTiersResult ReferencementBySerial(string serial) {
            return base.Channel.ReferencementBySerial(serial);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySerialAsync(string serial) {
            return base.Channel.ReferencementBySerialAsync(serial);
        }
        
        public CrudTiersResult ReferencementBySerialTiersUnknow(string serial, long tierspivotid) {
            return base.Channel.ReferencementBySerialTiersUnknow(serial, tierspivotid);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReferencementBySerialTiersUnknowAsync(string serial, long tierspivotid) {
            return base.Channel.ReferencementBySerialTiersUnknowAsync(serial, tierspivotid);
        }
        
        public CrudTiersResult ReabonnementByPivotId(long pivotid, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementByPivotId(pivotid, motifabandon);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementByPivotIdAsync(long pivotid, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementByPivotIdAsync(pivotid, motifabandon);
        }
        
        public CrudTiersResult ReabonnementByPivotIdWithStruc(long pivotid, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementByPivotIdWithStruc(pivotid, ligneparcreab);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementByPivotIdWithStrucAsync(long pivotid, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementByPivotIdWithStrucAsync(pivotid, ligneparcreab);
        }
        
        public CrudTiersResult ReabonnementBySiId(string siid, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementBySiId(siid, motifabandon);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySiIdAsync(string siid, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementBySiIdAsync(siid, motifabandon);
        }
        
        public CrudTiersResult ReabonnementBySiIdWithStruc(string siid, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementBySiIdWithStruc(siid, ligneparcreab);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySiIdWithStrucAsync(string siid, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementBySiIdWithStrucAsync(siid, ligneparcreab);
        }
        
        public CrudTiersResult ReabonnementBySerial(string serial, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementBySerial(serial, motifabandon);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySerialAsync(string serial, MotifAbandon motifabandon) {
            return base.Channel.ReabonnementBySerialAsync(serial, motifabandon);
        }
        
        public CrudTiersResult ReabonnementBySerialWithStruc(string serial, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementBySerialWithStruc(serial, ligneparcreab);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ReabonnementBySerialWithStrucAsync(string serial, MLigneParcReab ligneparcreab) {
            return base.Channel.ReabonnementBySerialWithStrucAsync(serial, ligneparcreab);
        }
        
        public CrudTiersResult[] MAJGratuiteByPivotId(long[] listPivotId, string acteur) {
            return base.Channel.MAJGratuiteByPivotId(listPivotId, acteur);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteByPivotIdAsync(long[] listPivotId, string acteur) {
            return base.Channel.MAJGratuiteByPivotIdAsync(listPivotId, acteur);
        }
        
        public CrudTiersResult[] MAJGratuiteBySiId(string[] listSiId, string acteur) {
            return base.Channel.MAJGratuiteBySiId(listSiId, acteur);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteBySiIdAsync(string[] listSiId, string acteur) {
            return base.Channel.MAJGratuiteBySiIdAsync(listSiId, acteur);
        }
        
        public CrudTiersResult[] MAJGratuiteBySerial(string[] listSerial, string acteur) {
            return base.Channel.MAJGratuiteBySerial(listSerial, acteur);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> MAJGratuiteBySerialAsync(string[] listSerial, string acteur) {
            return base.Channel.MAJGratuiteBySerialAsync(listSerial, acteur);
        }
        
        public CrudTiersResult ActivationByLigneParc(MLigneParc modifiedligneparc) {
            return base.Channel.ActivationByLigneParc(modifiedligneparc);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ActivationByLigneParcAsync(MLigneParc modifiedligneparc) {
            return base.Channel.ActivationByLigneParcAsync(modifiedligneparc);
        }
        
        public CrudTiersResult AttributionCleActivationByLigneParc(MLigneParc modifiedligneparc, string cleActivation) {
            return base.Channel.AttributionCleActivationByLigneParc(modifiedligneparc, cleActivation);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AttributionCleActivationByLigneParcAsync(MLigneParc modifiedligneparc, string cleActivation) {
            return base.Channel.AttributionCleActivationByLigneParcAsync(modifiedligneparc, cleActivation);
        }
        
        public CrudTiersResult[] ReferencementECByTiersPivotId(long tiersPivotId, string passPhrase, string[] listReference) {
            return base.Channel.ReferencementECByTiersPivotId(tiersPivotId, passPhrase, listReference);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ReferencementECByTiersPivotIdAsync(long tiersPivotId, string passPhrase, string[] listReference) {
            return base.Channel.ReferencementECByTiersPivotIdAsync(tiersPivotId, passPhrase, listReference);
        }
        
        public CrudTiersResult MAJLifeTimeEtatByLigneParcPivotId(long pivotId, LifeTimeEtat lifeTimeEtat) {
            return base.Channel.MAJLifeTimeEtatByLigneParcPivotId(pivotId, lifeTimeEtat);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> MAJLifeTimeEtatByLigneParcPivotIdAsync(long pivotId, LifeTimeEtat lifeTimeEtat) {
            return base.Channel.MAJLifeTimeEtatByLigneParcPivotIdAsync(pivotId, lifeTimeEtat);
        }

        public CrudTiersResult AddLigneParc(MLigneParc newligneparc) {
            return base.Channel.AddLigneParc(newligneparc);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddLigneParcAsync(MLigneParc newligneparc) {
            return base.Channel.AddLigneParcAsync(newligneparc);
        }
        
        public CrudTiersResult ModifyLigneParc(MLigneParc modifiedligneparc) {
            return base.Channel.ModifyLigneParc(modifiedligneparc);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyLigneParcAsync(MLigneParc modifiedligneparc) {
            return base.Channel.ModifyLigneParcAsync(modifiedligneparc);
        }
        
        public MPosteActive GetPosteActiveByPivotId(long pivotid, TypePosteActiveEntity ask) {
            return base.Channel.GetPosteActiveByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MPosteActive> GetPosteActiveByPivotIdAsync(long pivotid, TypePosteActiveEntity ask) {
            return base.Channel.GetPosteActiveByPivotIdAsync(pivotid, ask);
        }
        
        public MPosteActive GetPosteActiveBySiId(string siid, TypePosteActiveEntity ask) {
            return base.Channel.GetPosteActiveBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MPosteActive> GetPosteActiveBySiIdAsync(string siid, TypePosteActiveEntity ask) {
            return base.Channel.GetPosteActiveBySiIdAsync(siid, ask);
        }
        
        public MPosteActive[] GetPosteActivesByMachineId(string machineid) {
            return base.Channel.GetPosteActivesByMachineId(machineid);
        }
        
        public System.Threading.Tasks.Task<MPosteActive[]> GetPosteActivesByMachineIdAsync(string machineid) {
            return base.Channel.GetPosteActivesByMachineIdAsync(machineid);
        }
        
        public MPosteActive[] GetPosteActivesByLigneParcPivotId(long ligneparcpivotid) {
            return base.Channel.GetPosteActivesByLigneParcPivotId(ligneparcpivotid);
        }
        
        public System.Threading.Tasks.Task<MPosteActive[]> GetPosteActivesByLigneParcPivotIdAsync(long ligneparcpivotid) {
            return base.Channel.GetPosteActivesByLigneParcPivotIdAsync(ligneparcpivotid);
        }
        
        public MNumeroSerie[] GetNumeroSerieByLigneParcPivotId(long ligneparcpivotid) {
            return base.Channel.GetNumeroSerieByLigneParcPivotId(ligneparcpivotid);
        }
        
        public System.Threading.Tasks.Task<MNumeroSerie[]> GetNumeroSerieByLigneParcPivotIdAsync(long ligneparcpivotid) {
            return base.Channel.GetNumeroSerieByLigneParcPivotIdAsync(ligneparcpivotid);
        }
        
        public MNumeroSerie GetNumeroSerieByPivotId(long pivotid, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByPivotIdAsync(long pivotid, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByPivotIdAsync(pivotid, ask);
        }
        
        public MNumeroSerie GetNumeroSerieBySiId(string siid, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieBySiIdAsync(string siid, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieBySiIdAsync(siid, ask);
        }
        
        public MNumeroSerie GetNumeroSerieByCodeSecretPOSA(string codeSecretPOSA, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByCodeSecretPOSA(codeSecretPOSA, ask);
        }
        
        public System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByCodeSecretPOSAAsync(string codeSecretPOSA, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByCodeSecretPOSAAsync(codeSecretPOSA, ask);
        }
        
        public MNumeroSerie GetNumeroSerieByNumeroSerie(string numeroSerie, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByNumeroSerie(numeroSerie, ask);
        }
        
        public System.Threading.Tasks.Task<MNumeroSerie> GetNumeroSerieByNumeroSerieAsync(string numeroSerie, TypeNumeroSerieEntity ask) {
            return base.Channel.GetNumeroSerieByNumeroSerieAsync(numeroSerie, ask);
        }
        
        public CrudTiersResult ModifyNumeroSerie(MNumeroSerie numeroserie) {
            return base.Channel.ModifyNumeroSerie(numeroserie);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyNumeroSerieAsync(MNumeroSerie numeroserie) {
            return base.Channel.ModifyNumeroSerieAsync(numeroserie);
        }
        
        public CrudTiersResult InitializeCodeSecretPOSAByNumeroSerie(string numeroSerie, string codeSecretPOSA) {
            return base.Channel.InitializeCodeSecretPOSAByNumeroSerie(numeroSerie, codeSecretPOSA);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> InitializeCodeSecretPOSAByNumeroSerieAsync(string numeroSerie, string codeSecretPOSA) {
            return base.Channel.InitializeCodeSecretPOSAByNumeroSerieAsync(numeroSerie, codeSecretPOSA);
        }
        
        public CrudTiersResult ConsumeByCodeSecretPOSA(string codeSecretPOSA) {
            return base.Channel.ConsumeByCodeSecretPOSA(codeSecretPOSA);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ConsumeByCodeSecretPOSAAsync(string codeSecretPOSA) {
            return base.Channel.ConsumeByCodeSecretPOSAAsync(codeSecretPOSA);
        }
        
        public CrudTiersResult ConsumeByLigneParcPivotIdCodeSecretPOSA(long ligneParcPivotId, string codeSecretPOSA) {
            return base.Channel.ConsumeByLigneParcPivotIdCodeSecretPOSA(ligneParcPivotId, codeSecretPOSA);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ConsumeByLigneParcPivotIdCodeSecretPOSAAsync(long ligneParcPivotId, string codeSecretPOSA) {
            return base.Channel.ConsumeByLigneParcPivotIdCodeSecretPOSAAsync(ligneParcPivotId, codeSecretPOSA);
        }
        
        public CrudTiersResult ConsumeByLigneParcPivotID(long ligneParcPivotID) {
            return base.Channel.ConsumeByLigneParcPivotID(ligneParcPivotID);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ConsumeByLigneParcPivotIDAsync(long ligneParcPivotID) {
            return base.Channel.ConsumeByLigneParcPivotIDAsync(ligneParcPivotID);
        }
        
        public CrudTiersResult AddPosteActive(MPosteActive posteactive) {
            return base.Channel.AddPosteActive(posteactive);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddPosteActiveAsync(MPosteActive posteactive) {
            return base.Channel.AddPosteActiveAsync(posteactive);
        }
        
        public CrudTiersResult ModifyPosteActiveByMachineId(string machineid, MPosteActive posteactive) {
            return base.Channel.ModifyPosteActiveByMachineId(machineid, posteactive);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyPosteActiveByMachineIdAsync(string machineid, MPosteActive posteactive) {
            return base.Channel.ModifyPosteActiveByMachineIdAsync(machineid, posteactive);
        }
        
        public MAgrement GetAgrementByPivotId(long pivotid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MAgrement> GetAgrementByPivotIdAsync(long pivotid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementByPivotIdAsync(pivotid, ask);
        }
        
        public MAgrement GetAgrementBySiId(string siid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MAgrement> GetAgrementBySiIdAsync(string siid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementBySiIdAsync(siid, ask);
        }
        
        public MAgrements GetAgrementsByPartenaireAssociePivotId(long pivotid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssociePivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssociePivotIdAsync(long pivotid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssociePivotIdAsync(pivotid, ask);
        }
        
        public MAgrements GetAgrementsByPartenaireAssocieSiId(string siid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssocieSiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssocieSiIdAsync(string siid, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssocieSiIdAsync(siid, ask);
        }
        
        public MAgrements GetAgrementsByPartenaireAssocieCode(string code, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssocieCode(code, ask);
        }
        
        public System.Threading.Tasks.Task<MAgrements> GetAgrementsByPartenaireAssocieCodeAsync(string code, TypeAgrementEntity ask) {
            return base.Channel.GetAgrementsByPartenaireAssocieCodeAsync(code, ask);
        }
        
        public MTypePartenariat GetTypePartenariatByPivotId(long pivotid) {
            return base.Channel.GetTypePartenariatByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MTypePartenariat> GetTypePartenariatByPivotIdAsync(long pivotid) {
            return base.Channel.GetTypePartenariatByPivotIdAsync(pivotid);
        }
        
        public MTypePartenariat GetTypePartenariatBySiId(string siid) {
            return base.Channel.GetTypePartenariatBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MTypePartenariat> GetTypePartenariatBySiIdAsync(string siid) {
            return base.Channel.GetTypePartenariatBySiIdAsync(siid);
        }
        
        public MCompetence GetCompetenceByPivotId(long pivotid) {
            return base.Channel.GetCompetenceByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MCompetence> GetCompetenceByPivotIdAsync(long pivotid) {
            return base.Channel.GetCompetenceByPivotIdAsync(pivotid);
        }
        
        public MCompetence GetCompetenceBySiId(string siid) {
            return base.Channel.GetCompetenceBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MCompetence> GetCompetenceBySiIdAsync(string siid) {
            return base.Channel.GetCompetenceBySiIdAsync(siid);
        }
        
        public MCompetences GetCompetencesByInterlocuteurPivotId(long pivotid) {
            return base.Channel.GetCompetencesByInterlocuteurPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MCompetences> GetCompetencesByInterlocuteurPivotIdAsync(long pivotid) {
            return base.Channel.GetCompetencesByInterlocuteurPivotIdAsync(pivotid);
        }
        
        public MCompetences GetCompetencesByInterlocuteurSiId(string siid) {
            return base.Channel.GetCompetencesByInterlocuteurSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MCompetences> GetCompetencesByInterlocuteurSiIdAsync(string siid) {
            return base.Channel.GetCompetencesByInterlocuteurSiIdAsync(siid);
        }
        
        public MConnexion GetConnexionByPivotId(long pivotid) {
            return base.Channel.GetConnexionByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MConnexion> GetConnexionByPivotIdAsync(long pivotid) {
            return base.Channel.GetConnexionByPivotIdAsync(pivotid);
        }
        
        public MConnexion GetConnexionBySiId(string siid) {
            return base.Channel.GetConnexionBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MConnexion> GetConnexionBySiIdAsync(string siid) {
            return base.Channel.GetConnexionBySiIdAsync(siid);
        }
        
        public MConnexions GetConnexionsBySourcePivotId(long sourcePivotId, TypeConnexion ask) {
            return base.Channel.GetConnexionsBySourcePivotId(sourcePivotId, ask);
        }
        
        public System.Threading.Tasks.Task<MConnexions> GetConnexionsBySourcePivotIdAsync(long sourcePivotId, TypeConnexion ask) {
            return base.Channel.GetConnexionsBySourcePivotIdAsync(sourcePivotId, ask);
        }
        
        public MConnexions GetConnexionsByCiblePivotId(long ciblePivotId, TypeConnexion ask) {
            return base.Channel.GetConnexionsByCiblePivotId(ciblePivotId, ask);
        }
        
        public System.Threading.Tasks.Task<MConnexions> GetConnexionsByCiblePivotIdAsync(long ciblePivotId, TypeConnexion ask) {
            return base.Channel.GetConnexionsByCiblePivotIdAsync(ciblePivotId, ask);
        }
        
        public MJournalRef GetJournalRefByPivotId(long pivotid, TypeJournalRefEntity ask) {
            return base.Channel.GetJournalRefByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MJournalRef> GetJournalRefByPivotIdAsync(long pivotid, TypeJournalRefEntity ask) {
            return base.Channel.GetJournalRefByPivotIdAsync(pivotid, ask);
        }
        
        public CrudTiersResult AddJournalRef(MJournalRef newjournalref) {
            return base.Channel.AddJournalRef(newjournalref);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddJournalRefAsync(MJournalRef newjournalref) {
            return base.Channel.AddJournalRefAsync(newjournalref);
        }
        
        public MCodeIndice GetCodeIndiceByPivotId(long pivotid) {
            return base.Channel.GetCodeIndiceByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MCodeIndice> GetCodeIndiceByPivotIdAsync(long pivotid) {
            return base.Channel.GetCodeIndiceByPivotIdAsync(pivotid);
        }
        
        public MCodeIndices GetCodeIndicesByCode(string code) {
            return base.Channel.GetCodeIndicesByCode(code);
        }
        
        public System.Threading.Tasks.Task<MCodeIndices> GetCodeIndicesByCodeAsync(string code) {
            return base.Channel.GetCodeIndicesByCodeAsync(code);
        }
        
        public MCodeIndice GetCodeIndiceByDate(string code, System.DateTime date) {
            return base.Channel.GetCodeIndiceByDate(code, date);
        }
        
        public System.Threading.Tasks.Task<MCodeIndice> GetCodeIndiceByDateAsync(string code, System.DateTime date) {
            return base.Channel.GetCodeIndiceByDateAsync(code, date);
        }
        
        public MCertification GetCertificationByPivotId(long pivotid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MCertification> GetCertificationByPivotIdAsync(long pivotid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationByPivotIdAsync(pivotid, ask);
        }
        
        public MCertification GetCertificationBySiId(string siid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MCertification> GetCertificationBySiIdAsync(string siid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationBySiIdAsync(siid, ask);
        }
        
        public MCertifications GetCertificationsByInterlocuteurPivotId(long pivotid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationsByInterlocuteurPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MCertifications> GetCertificationsByInterlocuteurPivotIdAsync(long pivotid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationsByInterlocuteurPivotIdAsync(pivotid, ask);
        }
        
        public MCertifications GetCertificationsByInterlocuteurSiId(string siid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationsByInterlocuteurSiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MCertifications> GetCertificationsByInterlocuteurSiIdAsync(string siid, TypeCertificationEntity ask) {
            return base.Channel.GetCertificationsByInterlocuteurSiIdAsync(siid, ask);
        }
        
        public MTypeCertification GetTypeCertificationByPivotId(long pivotid, TypeTypeCertificationEntity ask) {
            return base.Channel.GetTypeCertificationByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTypeCertification> GetTypeCertificationByPivotIdAsync(long pivotid, TypeTypeCertificationEntity ask) {
            return base.Channel.GetTypeCertificationByPivotIdAsync(pivotid, ask);
        }
        
        public MTypeCertification GetTypeCertificationBySiId(string siid, TypeTypeCertificationEntity ask) {
            return base.Channel.GetTypeCertificationBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MTypeCertification> GetTypeCertificationBySiIdAsync(string siid, TypeTypeCertificationEntity ask) {
            return base.Channel.GetTypeCertificationBySiIdAsync(siid, ask);
        }
        
        public MCustomers GetSubscriptionByDate(System.DateTime dateDebut, string dateFin, bool init, string Target, int page, int pagesize) {
            return base.Channel.GetSubscriptionByDate(dateDebut, dateFin, init, Target, page, pagesize);
        }
        
        public System.Threading.Tasks.Task<MCustomers> GetSubscriptionByDateAsync(System.DateTime dateDebut, string dateFin, bool init, string Target, int page, int pagesize) {
            return base.Channel.GetSubscriptionByDateAsync(dateDebut, dateFin, init, Target, page, pagesize);
        }
        
        public Pays GetPaysByCodeAlpha3(string code) {
            return base.Channel.GetPaysByCodeAlpha3(code);
        }
        
        public System.Threading.Tasks.Task<Pays> GetPaysByCodeAlpha3Async(string code) {
            return base.Channel.GetPaysByCodeAlpha3Async(code);
        }
        
        public Pays GetPaysByCodeAlpha2(string code) {
            return base.Channel.GetPaysByCodeAlpha2(code);
        }
        
        public System.Threading.Tasks.Task<Pays> GetPaysByCodeAlpha2Async(string code) {
            return base.Channel.GetPaysByCodeAlpha2Async(code);
        }
        
        public Pays FindPaysByName(string name) {
            return base.Channel.FindPaysByName(name);
        }
        
        public System.Threading.Tasks.Task<Pays> FindPaysByNameAsync(string name) {
            return base.Channel.FindPaysByNameAsync(name);
        }
        
        public Pays[] GetAllPays() {
            return base.Channel.GetAllPays();
        }
        
        public System.Threading.Tasks.Task<Pays[]> GetAllPaysAsync() {
            return base.Channel.GetAllPaysAsync();
        }
        
        public SVIObject GetIdentANI(string NumTel) {
            return base.Channel.GetIdentANI(NumTel);
        }
        
        public System.Threading.Tasks.Task<SVIObject> GetIdentANIAsync(string NumTel) {
            return base.Channel.GetIdentANIAsync(NumTel);
        }
        
        public SVIObject GetIdentNumClient(string IdClient) {
            return base.Channel.GetIdentNumClient(IdClient);
        }
        
        public System.Threading.Tasks.Task<SVIObject> GetIdentNumClientAsync(string IdClient) {
            return base.Channel.GetIdentNumClientAsync(IdClient);
        }
        
        public SVISalesObject GetIdentANISales(string NumTel) {
            return base.Channel.GetIdentANISales(NumTel);
        }
        
        public System.Threading.Tasks.Task<SVISalesObject> GetIdentANISalesAsync(string NumTel) {
            return base.Channel.GetIdentANISalesAsync(NumTel);
        }
        
        public SVISalesObject GetIdentNumClientSales(string IdClient) {
            return base.Channel.GetIdentNumClientSales(IdClient);
        }
        
        public System.Threading.Tasks.Task<SVISalesObject> GetIdentNumClientSalesAsync(string IdClient) {
            return base.Channel.GetIdentNumClientSalesAsync(IdClient);
        }
        
        public SearchTiersResult SearchExistingTiers(MTiers tiers) {
            return base.Channel.SearchExistingTiers(tiers);
        }
        
        public System.Threading.Tasks.Task<SearchTiersResult> SearchExistingTiersAsync(MTiers tiers) {
            return base.Channel.SearchExistingTiersAsync(tiers);
        }
        
        public ListTiersError GetListTiersError() {
            return base.Channel.GetListTiersError();
        }
        
        public System.Threading.Tasks.Task<ListTiersError> GetListTiersErrorAsync() {
            return base.Channel.GetListTiersErrorAsync();
        }
        
        public string Ping(string pingString) {
            return base.Channel.Ping(pingString);
        }
        
        public System.Threading.Tasks.Task<string> PingAsync(string pingString) {
            return base.Channel.PingAsync(pingString);
        }
        
        public MTiers GetTiersByTiersCodeTiers(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeTiers(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeTiersAsync(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeTiersAsync(code, ask);
        }
        
        public MTiers GetTiersByTiersCode(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCode(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeAsync(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeAsync(code, ask);
        }
        
        public MTiers GetTiersByTiersCodeIsis(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeIsis(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeIsisAsync(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeIsisAsync(code, ask);
        }
        
        public MTiers GetTiersByTiersCodeCiel(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeCiel(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeCielAsync(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeCielAsync(code, ask);
        }
        
        public MTiers GetTiersByTiersCodeTransco(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeTransco(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByTiersCodeTranscoAsync(string code, TypeTiersEntity ask) {
            return base.Channel.GetTiersByTiersCodeTranscoAsync(code, ask);
        }
        
        public MTiers GetTiersByPivotId(long pivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByPivotIdAsync(long pivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersByPivotIdAsync(pivotid, ask);
        }
        
        public MTiers GetTiersBySiId(string siid, TypeTiersEntity ask) {
            return base.Channel.GetTiersBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersBySiIdAsync(string siid, TypeTiersEntity ask) {
            return base.Channel.GetTiersBySiIdAsync(siid, ask);
        }
        
        public MTiers GetTiersByPhone(string phone, TypeTiersEntity ask) {
            return base.Channel.GetTiersByPhone(phone, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByPhoneAsync(string phone, TypeTiersEntity ask) {
            return base.Channel.GetTiersByPhoneAsync(phone, ask);
        }
        
        public MTiers GetTiersByMail(string mail, TypeTiersEntity ask) {
            return base.Channel.GetTiersByMail(mail, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByMailAsync(string mail, TypeTiersEntity ask) {
            return base.Channel.GetTiersByMailAsync(mail, ask);
        }
        
        public MTiers GetTiersByNumeroSerie(string serial, TypeTiersEntity ask) {
            return base.Channel.GetTiersByNumeroSerie(serial, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersByNumeroSerieAsync(string serial, TypeTiersEntity ask) {
            return base.Channel.GetTiersByNumeroSerieAsync(serial, ask);
        }
        
        public MTiers GetTiersBySiret(string siret, TypeTiersEntity ask) {
            return base.Channel.GetTiersBySiret(siret, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersBySiretAsync(string siret, TypeTiersEntity ask) {
            return base.Channel.GetTiersBySiretAsync(siret, ask);
        }
        
        public MTiers[] GetTiersListBySiret(string siret, TypeTiersEntity ask) {
            return base.Channel.GetTiersListBySiret(siret, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers[]> GetTiersListBySiretAsync(string siret, TypeTiersEntity ask) {
            return base.Channel.GetTiersListBySiretAsync(siret, ask);
        }
        
        public MTiers[] GetTiersByDateModification(System.DateTime superiororegaldatepivot, TypeTiersEntity ask) {
            return base.Channel.GetTiersByDateModification(superiororegaldatepivot, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers[]> GetTiersByDateModificationAsync(System.DateTime superiororegaldatepivot, TypeTiersEntity ask) {
            return base.Channel.GetTiersByDateModificationAsync(superiororegaldatepivot, ask);
        }
        
        public MTiers ExpandTiers(MTiers tiers, TypeTiersEntity ask) {
            return base.Channel.ExpandTiers(tiers, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> ExpandTiersAsync(MTiers tiers, TypeTiersEntity ask) {
            return base.Channel.ExpandTiersAsync(tiers, ask);
        }
        
        public MTiers GetTiersParentFromAdress(MAdresse adresse, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromAdress(adresse, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromAdressAsync(MAdresse adresse, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromAdressAsync(adresse, ask);
        }
        
        public MTiers GetTiersParentFromAdressPivotId(long adressepivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromAdressPivotId(adressepivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromAdressPivotIdAsync(long adressepivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromAdressPivotIdAsync(adressepivotid, ask);
        }
        
        public MTiers GetTiersParentFromInterlocuteur(MInterlocuteur interlocuteur, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteur(interlocuteur, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurAsync(MInterlocuteur interlocuteur, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteurAsync(interlocuteur, ask);
        }

        public MTiers[] GetTiersDetenteurbyTiersMaintenancePivotId(long tiersMaintenancePivotId, string raisonSociale) {
            return base.Channel.GetTiersDetenteurbyTiersMaintenancePivotId( tiersMaintenancePivotId, raisonSociale);
        }

        public System.Threading.Tasks.Task<MTiers[]> GetTiersDetenteurbyTiersMaintenancePivotIdAsync(long tiersMaintenancePivotId, string raisonSociale) {
            return base.Channel.GetTiersDetenteurbyTiersMaintenancePivotIdAsync( tiersMaintenancePivotId, raisonSociale);
        }
        
        public MTiers GetTiersParentFromInterlocuteurPivotId(long interlocuteurpivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteurPivotId(interlocuteurpivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurPivotIdAsync(long interlocuteurpivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteurPivotIdAsync(interlocuteurpivotid, ask);
        }
        
        public MTiers GetTiersParentFromInterlocuteurPhone(string phone, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteurPhone(phone, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromInterlocuteurPhoneAsync(string phone, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromInterlocuteurPhoneAsync(phone, ask);
        }
        
        public MTiers GetTiersParentFromIBan(MIban iban, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromIBan(iban, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromIBanAsync(MIban iban, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromIBanAsync(iban, ask);
        }
        
        public MTiers GetTiersParentFromIBanPivotId(long ibanpivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromIBanPivotId(ibanpivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiers> GetTiersParentFromIBanPivotIdAsync(long ibanpivotid, TypeTiersEntity ask) {
            return base.Channel.GetTiersParentFromIBanPivotIdAsync(ibanpivotid, ask);
        }
        
        public bool IsSameTiers(MTiers oldTiers, MTiers newTiers) {
            return base.Channel.IsSameTiers(oldTiers, newTiers);
        }
        
        public System.Threading.Tasks.Task<bool> IsSameTiersAsync(MTiers oldTiers, MTiers newTiers) {
            return base.Channel.IsSameTiersAsync(oldTiers, newTiers);
        }
        
        public MTiersTransco GetTiersTranscoByPivotId(long pivotid, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoByPivotIdAsync(long pivotid, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByPivotIdAsync(pivotid, ask);
        }
        
        public MTiersTransco GetTiersTranscoBySiId(string siid, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoBySiIdAsync(string siid, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoBySiIdAsync(siid, ask);
        }
        
        public MTiersTranscos GetTiersTranscoByCodeTiers(string code, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByCodeTiers(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiersTranscos> GetTiersTranscoByCodeTiersAsync(string code, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByCodeTiersAsync(code, ask);
        }
        
        public MTiersTransco GetTiersTranscoByCodeIsis(string code, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByCodeIsis(code, ask);
        }
        
        public System.Threading.Tasks.Task<MTiersTransco> GetTiersTranscoByCodeIsisAsync(string code, TypeTiersTranscoEntity ask) {
            return base.Channel.GetTiersTranscoByCodeIsisAsync(code, ask);
        }
        
        public MAdresse GetAdressByPivotId(long pivotid) {
            return base.Channel.GetAdressByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MAdresse> GetAdressByPivotIdAsync(long pivotid) {
            return base.Channel.GetAdressByPivotIdAsync(pivotid);
        }
        
        public MAdresse GetAdressBySiId(string siid) {
            return base.Channel.GetAdressBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MAdresse> GetAdressBySiIdAsync(string siid) {
            return base.Channel.GetAdressBySiIdAsync(siid);
        }
        
        public MAdresses GetAdressesByTiersPivotId(long pivotid) {
            return base.Channel.GetAdressesByTiersPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersPivotIdAsync(long pivotid) {
            return base.Channel.GetAdressesByTiersPivotIdAsync(pivotid);
        }
        
        public MAdresses GetAdressesByTiersSiId(string siid) {
            return base.Channel.GetAdressesByTiersSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersSiIdAsync(string siid) {
            return base.Channel.GetAdressesByTiersSiIdAsync(siid);
        }
        
        public MAdresses GetAdressesByTiersCode(string code) {
            return base.Channel.GetAdressesByTiersCode(code);
        }
        
        public System.Threading.Tasks.Task<MAdresses> GetAdressesByTiersCodeAsync(string code) {
            return base.Channel.GetAdressesByTiersCodeAsync(code);
        }
        
        public MInterlocuteur GetInterlocuteurByPivotId(long pivotid) {
            return base.Channel.GetInterlocuteurByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPivotIdAsync(long pivotid) {
            return base.Channel.GetInterlocuteurByPivotIdAsync(pivotid);
        }
        
        public MInterlocuteur GetInterlocuteurByPivotIdExpand(long pivotid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByPivotIdExpand(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPivotIdExpandAsync(long pivotid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByPivotIdExpandAsync(pivotid, ask);
        }
        
        public MInterlocuteur GetInterlocuteurBySiId(string siid) {
            return base.Channel.GetInterlocuteurBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurBySiIdAsync(string siid) {
            return base.Channel.GetInterlocuteurBySiIdAsync(siid);
        }
        
        public MInterlocuteur GetInterlocuteurBySiIdExpand(string siid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurBySiIdExpand(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurBySiIdExpandAsync(string siid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurBySiIdExpandAsync(siid, ask);
        }
        
        public MInterlocuteur GetInterlocuteurByMail(string mail) {
            return base.Channel.GetInterlocuteurByMail(mail);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByMailAsync(string mail) {
            return base.Channel.GetInterlocuteurByMailAsync(mail);
        }
        
        public MInterlocuteur GetInterlocuteurByMailExpand(string mail, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByMailExpand(mail, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByMailExpandAsync(string mail, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByMailExpandAsync(mail, ask);
        }
        
        public MInterlocuteur GetInterlocuteurByPhone(string phone) {
            return base.Channel.GetInterlocuteurByPhone(phone);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPhoneAsync(string phone) {
            return base.Channel.GetInterlocuteurByPhoneAsync(phone);
        }
        
        public MInterlocuteur GetInterlocuteurByPhoneExpand(string phone, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByPhoneExpand(phone, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur> GetInterlocuteurByPhoneExpandAsync(string phone, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteurByPhoneExpandAsync(phone, ask);
        }
        
        public MInterlocuteur[] GetAllInterlocuteurWithTheSameMail(string mail) {
            return base.Channel.GetAllInterlocuteurWithTheSameMail(mail);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur[]> GetAllInterlocuteurWithTheSameMailAsync(string mail) {
            return base.Channel.GetAllInterlocuteurWithTheSameMailAsync(mail);
        }
        
        public MInterlocuteur[] GetAllInterlocuteurWithTheSameMailExpand(string mail, TypeInterlocuteurEntity ask) {
            return base.Channel.GetAllInterlocuteurWithTheSameMailExpand(mail, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteur[]> GetAllInterlocuteurWithTheSameMailExpandAsync(string mail, TypeInterlocuteurEntity ask) {
            return base.Channel.GetAllInterlocuteurWithTheSameMailExpandAsync(mail, ask);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersPivotId(long pivotid) {
            return base.Channel.GetInterlocuteursByTiersPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersPivotIdAsync(long pivotid) {
            return base.Channel.GetInterlocuteursByTiersPivotIdAsync(pivotid);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersPivotIdExpand(long pivotid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersPivotIdExpand(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersPivotIdExpandAsync(long pivotid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersPivotIdExpandAsync(pivotid, ask);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersSiId(string siid) {
            return base.Channel.GetInterlocuteursByTiersSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersSiIdAsync(string siid) {
            return base.Channel.GetInterlocuteursByTiersSiIdAsync(siid);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersSiIdExpand(string siid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersSiIdExpand(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersSiIdExpandAsync(string siid, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersSiIdExpandAsync(siid, ask);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersCode(string code) {
            return base.Channel.GetInterlocuteursByTiersCode(code);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersCodeAsync(string code) {
            return base.Channel.GetInterlocuteursByTiersCodeAsync(code);
        }
        
        public MInterlocuteurs GetInterlocuteursByTiersCodeExpand(string code, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersCodeExpand(code, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurs> GetInterlocuteursByTiersCodeExpandAsync(string code, TypeInterlocuteurEntity ask) {
            return base.Channel.GetInterlocuteursByTiersCodeExpandAsync(code, ask);
        }
        
        public MInterlocuteurRole GetInterlocuteurRoleByPivotId(long pivotid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRoleByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurRole> GetInterlocuteurRoleByPivotIdAsync(long pivotid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRoleByPivotIdAsync(pivotid, ask);
        }
        
        public MInterlocuteurRole GetInterlocuteurRoleBySiId(string siid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRoleBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurRole> GetInterlocuteurRoleBySiIdAsync(string siid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRoleBySiIdAsync(siid, ask);
        }
        
        public MInterlocuteurRoles GetInterlocuteurRolesByInterlocuteurPivotId(long pivotid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRolesByInterlocuteurPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurRoles> GetInterlocuteurRolesByInterlocuteurPivotIdAsync(long pivotid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRolesByInterlocuteurPivotIdAsync(pivotid, ask);
        }
        
        public MInterlocuteurRoles GetInterlocuteurRolesByInterlocuteurSiId(string siid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRolesByInterlocuteurSiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MInterlocuteurRoles> GetInterlocuteurRolesByInterlocuteurSiIdAsync(string siid, TypeInterlocuteurRoleEntity ask) {
            return base.Channel.GetInterlocuteurRolesByInterlocuteurSiIdAsync(siid, ask);
        }
        
        public CrudTiersResult AddRoleToInterlocuteur(MInterlocuteurRole newInterlocuteurRole) {
            return base.Channel.AddRoleToInterlocuteur(newInterlocuteurRole);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddRoleToInterlocuteurAsync(MInterlocuteurRole newInterlocuteurRole) {
            return base.Channel.AddRoleToInterlocuteurAsync(newInterlocuteurRole);
        }
        
        public MRole GetRoleByPivotId(long pivotid) {
            return base.Channel.GetRoleByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MRole> GetRoleByPivotIdAsync(long pivotid) {
            return base.Channel.GetRoleByPivotIdAsync(pivotid);
        }
        
        public MRole GetRoleBySiId(string siid) {
            return base.Channel.GetRoleBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MRole> GetRoleBySiIdAsync(string siid) {
            return base.Channel.GetRoleBySiIdAsync(siid);
        }
        
        public MRoles GetAllRoles() {
            return base.Channel.GetAllRoles();
        }
        
        public System.Threading.Tasks.Task<MRoles> GetAllRolesAsync() {
            return base.Channel.GetAllRolesAsync();
        }
        
        public MIban GetIbanByPivotId(long pivotid) {
            return base.Channel.GetIbanByPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MIban> GetIbanByPivotIdAsync(long pivotid) {
            return base.Channel.GetIbanByPivotIdAsync(pivotid);
        }
        
        public MIban GetIbanBySiId(string siid) {
            return base.Channel.GetIbanBySiId(siid);
        }
        
        public System.Threading.Tasks.Task<MIban> GetIbanBySiIdAsync(string siid) {
            return base.Channel.GetIbanBySiIdAsync(siid);
        }
        
        public MIban GetIbanPrincipalByTiersPivotId(long pivotid) {
            return base.Channel.GetIbanPrincipalByTiersPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MIban> GetIbanPrincipalByTiersPivotIdAsync(long pivotid) {
            return base.Channel.GetIbanPrincipalByTiersPivotIdAsync(pivotid);
        }
        
        public MIbans GetIbansByTiersPivotId(long pivotid) {
            return base.Channel.GetIbansByTiersPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MIbans> GetIbansByTiersPivotIdAsync(long pivotid) {
            return base.Channel.GetIbansByTiersPivotIdAsync(pivotid);
        }
        
        public MIbans GetIbansByTiersSiId(string siid) {
            return base.Channel.GetIbansByTiersSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MIbans> GetIbansByTiersSiIdAsync(string siid) {
            return base.Channel.GetIbansByTiersSiIdAsync(siid);
        }
        
        public MIbans GetIbansByTiersCode(string code) {
            return base.Channel.GetIbansByTiersCode(code);
        }
        
        public System.Threading.Tasks.Task<MIbans> GetIbansByTiersCodeAsync(string code) {
            return base.Channel.GetIbansByTiersCodeAsync(code);
        }
        
        public CrudTiersResult AddTiersOld(MTiers newTiers) {
            return base.Channel.AddTiersOld(newTiers);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddTiersOldAsync(MTiers newTiers) {
            return base.Channel.AddTiersOldAsync(newTiers);
        }
        
        public CrudTiersResult AddTiers(MTiers newTiers) {
            return base.Channel.AddTiers(newTiers);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddTiersAsync(MTiers newTiers) {
            return base.Channel.AddTiersAsync(newTiers);
        }
        
        public CrudTiersResult ModifyTiersOld(MTiers modifiedTiers) {
            return base.Channel.ModifyTiersOld(modifiedTiers);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyTiersOldAsync(MTiers modifiedTiers) {
            return base.Channel.ModifyTiersOldAsync(modifiedTiers);
        }
        
        public CrudTiersResult ModifyTiers(MTiers modifiedTiers) {
            return base.Channel.ModifyTiers(modifiedTiers);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> ModifyTiersAsync(MTiers modifiedTiers) {
            return base.Channel.ModifyTiersAsync(modifiedTiers);
        }
        
        public CrudTiersResult DeleteTiersOld(MTiers Tierstodelete) {
            return base.Channel.DeleteTiersOld(Tierstodelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> DeleteTiersOldAsync(MTiers Tierstodelete) {
            return base.Channel.DeleteTiersOldAsync(Tierstodelete);
        }
        
        public CrudTiersResult DeleteTiers(MTiers Tierstodelete) {
            return base.Channel.DeleteTiers(Tierstodelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> DeleteTiersAsync(MTiers Tierstodelete) {
            return base.Channel.DeleteTiersAsync(Tierstodelete);
        }
        
        public CrudTiersResult[] AddNewAdressesToTiers(MTiers Parent, MAdresses newAdresses) {
            return base.Channel.AddNewAdressesToTiers(Parent, newAdresses);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewAdressesToTiersAsync(MTiers Parent, MAdresses newAdresses) {
            return base.Channel.AddNewAdressesToTiersAsync(Parent, newAdresses);
        }
        
        public CrudTiersResult[] AddNewAdressesToTiersPivotId(long tierspivotid, MAdresses newAdresses) {
            return base.Channel.AddNewAdressesToTiersPivotId(tierspivotid, newAdresses);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewAdressesToTiersPivotIdAsync(long tierspivotid, MAdresses newAdresses) {
            return base.Channel.AddNewAdressesToTiersPivotIdAsync(tierspivotid, newAdresses);
        }
        
        public CrudTiersResult[] ModifyAdressesFromTiers(MTiers Parent, MAdresses AdressesToDModify) {
            return base.Channel.ModifyAdressesFromTiers(Parent, AdressesToDModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyAdressesFromTiersAsync(MTiers Parent, MAdresses AdressesToDModify) {
            return base.Channel.ModifyAdressesFromTiersAsync(Parent, AdressesToDModify);
        }
        
        public CrudTiersResult[] ModifyAdressesFromTiersPivotId(long tierspivotid, MAdresses AdressesToDModify) {
            return base.Channel.ModifyAdressesFromTiersPivotId(tierspivotid, AdressesToDModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyAdressesFromTiersPivotIdAsync(long tierspivotid, MAdresses AdressesToDModify) {
            return base.Channel.ModifyAdressesFromTiersPivotIdAsync(tierspivotid, AdressesToDModify);
        }
        
        public CrudTiersResult[] DeleteAdressesFromTiers(MTiers Parent, MAdresses AdressesToDelete) {
            return base.Channel.DeleteAdressesFromTiers(Parent, AdressesToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteAdressesFromTiersAsync(MTiers Parent, MAdresses AdressesToDelete) {
            return base.Channel.DeleteAdressesFromTiersAsync(Parent, AdressesToDelete);
        }
        
        public CrudTiersResult[] DeleteAdressesFromTiersPivotId(long tierspivotid, MAdresses AdressesToDelete) {
            return base.Channel.DeleteAdressesFromTiersPivotId(tierspivotid, AdressesToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteAdressesFromTiersPivotIdAsync(long tierspivotid, MAdresses AdressesToDelete) {
            return base.Channel.DeleteAdressesFromTiersPivotIdAsync(tierspivotid, AdressesToDelete);
        }

        public CrudTiersResult AddNewInterlocuteurPrincipalToTiersPivotId(long tierspivotid, MInterlocuteur newPrincipal) {
            return base.Channel.AddNewInterlocuteurPrincipalToTiersPivotId( tierspivotid, newPrincipal);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddNewInterlocuteurPrincipalToTiersPivotIdAsync(long tierspivotid, MInterlocuteur newPrincipal) {
            return base.Channel.AddNewInterlocuteurPrincipalToTiersPivotIdAsync(tierspivotid, newPrincipal);
        }
        
        public CrudTiersResult AddNewInterlocuteurPrincipalToTiers(MTiers parent, MInterlocuteur newPrincipal) {
            return base.Channel.AddNewInterlocuteurPrincipalToTiers(parent, newPrincipal);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult> AddNewInterlocuteurPrincipalToTiersAsync(MTiers parent, MInterlocuteur newPrincipal) {
            return base.Channel.AddNewInterlocuteurPrincipalToTiersAsync(parent, newPrincipal);
        }
        
        public CrudTiersResult[] AddNewInterlocuteursToTiers(MTiers Parent, MInterlocuteurs newInterlocuteurs) {
            return base.Channel.AddNewInterlocuteursToTiers(Parent, newInterlocuteurs);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewInterlocuteursToTiersAsync(MTiers Parent, MInterlocuteurs newInterlocuteurs) {
            return base.Channel.AddNewInterlocuteursToTiersAsync(Parent, newInterlocuteurs);
        }
        
        public CrudTiersResult[] AddNewInterlocuteursToTiersPivotId(long tierspivotid, MInterlocuteurs newInterlocuteurs) {
            return base.Channel.AddNewInterlocuteursToTiersPivotId(tierspivotid, newInterlocuteurs);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewInterlocuteursToTiersPivotIdAsync(long tierspivotid, MInterlocuteurs newInterlocuteurs) {
            return base.Channel.AddNewInterlocuteursToTiersPivotIdAsync(tierspivotid, newInterlocuteurs);
        }
        
        public CrudTiersResult[] ModifyInterlocuteursFromTiers(MTiers Parent, MInterlocuteurs InterlocuteursToModify) {
            return base.Channel.ModifyInterlocuteursFromTiers(Parent, InterlocuteursToModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyInterlocuteursFromTiersAsync(MTiers Parent, MInterlocuteurs InterlocuteursToModify) {
            return base.Channel.ModifyInterlocuteursFromTiersAsync(Parent, InterlocuteursToModify);
        }
        
        public CrudTiersResult[] ModifyInterlocuteursFromTiersPivotId(long tierspivotid, MInterlocuteurs InterlocuteursToModify) {
            return base.Channel.ModifyInterlocuteursFromTiersPivotId(tierspivotid, InterlocuteursToModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyInterlocuteursFromTiersPivotIdAsync(long tierspivotid, MInterlocuteurs InterlocuteursToModify) {
            return base.Channel.ModifyInterlocuteursFromTiersPivotIdAsync(tierspivotid, InterlocuteursToModify);
        }
        
        public CrudTiersResult[] DeleteInterlocuteursFromTiers(MTiers Parent, MInterlocuteurs InterlocuteursToDelete) {
            return base.Channel.DeleteInterlocuteursFromTiers(Parent, InterlocuteursToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteInterlocuteursFromTiersAsync(MTiers Parent, MInterlocuteurs InterlocuteursToDelete) {
            return base.Channel.DeleteInterlocuteursFromTiersAsync(Parent, InterlocuteursToDelete);
        }
        
        public CrudTiersResult[] DeleteInterlocuteursFromTiersPivotId(long tierspivotid, MInterlocuteurs InterlocuteursToDelete) {
            return base.Channel.DeleteInterlocuteursFromTiersPivotId(tierspivotid, InterlocuteursToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteInterlocuteursFromTiersPivotIdAsync(long tierspivotid, MInterlocuteurs InterlocuteursToDelete) {
            return base.Channel.DeleteInterlocuteursFromTiersPivotIdAsync(tierspivotid, InterlocuteursToDelete);
        }
        
        public CrudTiersResult[] AddNewIbansToTiers(MTiers Parent, MIbans newIbans) {
            return base.Channel.AddNewIbansToTiers(Parent, newIbans);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewIbansToTiersAsync(MTiers Parent, MIbans newIbans) {
            return base.Channel.AddNewIbansToTiersAsync(Parent, newIbans);
        }
        
        public CrudTiersResult[] AddNewIbansToTiersPivotId(long tierspivotid, MIbans newIbans) {
            return base.Channel.AddNewIbansToTiersPivotId(tierspivotid, newIbans);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> AddNewIbansToTiersPivotIdAsync(long tierspivotid, MIbans newIbans) {
            return base.Channel.AddNewIbansToTiersPivotIdAsync(tierspivotid, newIbans);
        }
        
        public CrudTiersResult[] ModifyIbansFromTiers(MTiers Parent, MIbans IbansToModify) {
            return base.Channel.ModifyIbansFromTiers(Parent, IbansToModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyIbansFromTiersAsync(MTiers Parent, MIbans IbansToModify) {
            return base.Channel.ModifyIbansFromTiersAsync(Parent, IbansToModify);
        }
        
        public CrudTiersResult[] ModifyIbansFromTiersPivotId(long tierspivotid, MIbans IbansToModify) {
            return base.Channel.ModifyIbansFromTiersPivotId(tierspivotid, IbansToModify);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> ModifyIbansFromTiersPivotIdAsync(long tierspivotid, MIbans IbansToModify) {
            return base.Channel.ModifyIbansFromTiersPivotIdAsync(tierspivotid, IbansToModify);
        }
        
        public CrudTiersResult[] DeleteIbansFromTiers(MTiers Parent, MIbans IbansToDelete) {
            return base.Channel.DeleteIbansFromTiers(Parent, IbansToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteIbansFromTiersAsync(MTiers Parent, MIbans IbansToDelete) {
            return base.Channel.DeleteIbansFromTiersAsync(Parent, IbansToDelete);
        }
        
        public CrudTiersResult[] DeleteIbansFromTiersPivotId(long tierspivotid, MIbans IbansToDelete) {
            return base.Channel.DeleteIbansFromTiersPivotId(tierspivotid, IbansToDelete);
        }
        
        public System.Threading.Tasks.Task<CrudTiersResult[]> DeleteIbansFromTiersPivotIdAsync(long tierspivotid, MIbans IbansToDelete) {
            return base.Channel.DeleteIbansFromTiersPivotIdAsync(tierspivotid, IbansToDelete);
        }
        
        public CreateTiersResult CreateFullTiers(MTiers tiers, MInterlocuteurs interlocs, MAdresses adresses, MIbans ibans, int indiceinterlocuteurprincipal) {
            return base.Channel.CreateFullTiers(tiers, interlocs, adresses, ibans, indiceinterlocuteurprincipal);
        }
        
        public System.Threading.Tasks.Task<CreateTiersResult> CreateFullTiersAsync(MTiers tiers, MInterlocuteurs interlocs, MAdresses adresses, MIbans ibans, int indiceinterlocuteurprincipal) {
            return base.Channel.CreateFullTiersAsync(tiers, interlocs, adresses, ibans, indiceinterlocuteurprincipal);
        }
        
        public MLigneParc GetLigneParcByPivotId(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> GetLigneParcByPivotIdAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByPivotIdAsync(pivotid, ask);
        }
        
        public MLigneParc GetLigneParcBySiId(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> GetLigneParcBySiIdAsync(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcBySiIdAsync(siid, ask);
        }
        
        public MLigneParc GetFirstLigneParcMatchWhihSerial(string serial, TypeProduit typeproduit, SousTypeProduit soustypeproduit, LifeTimeEtat status, TypeLigneParcEntity ask) {
            return base.Channel.GetFirstLigneParcMatchWhihSerial(serial, typeproduit, soustypeproduit, status, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> GetFirstLigneParcMatchWhihSerialAsync(string serial, TypeProduit typeproduit, SousTypeProduit soustypeproduit, LifeTimeEtat status, TypeLigneParcEntity ask) {
            return base.Channel.GetFirstLigneParcMatchWhihSerialAsync(serial, typeproduit, soustypeproduit, status, ask);
        }
        
        public MLigneParc GetLigneParcByNumeroSerieAndTiersUnknow(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByNumeroSerieAndTiersUnknow(serial, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> GetLigneParcByNumeroSerieAndTiersUnknowAsync(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByNumeroSerieAndTiersUnknowAsync(serial, ask);
        }
        
        public MLigneParc GetLigneParcByProduitId(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByProduitId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> GetLigneParcByProduitIdAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetLigneParcByProduitIdAsync(pivotid, ask);
        }
        
        public MLignesParcs GetLignesParcsByNumeroSerie(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLignesParcsByNumeroSerie(serial, ask);
        }
        
        public System.Threading.Tasks.Task<MLignesParcs> GetLignesParcsByNumeroSerieAsync(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLignesParcsByNumeroSerieAsync(serial, ask);
        }
        
        public MLignesParcs GetLignesParcsByNumeroSerieInstalle(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLignesParcsByNumeroSerieInstalle(serial, ask);
        }
        
        public System.Threading.Tasks.Task<MLignesParcs> GetLignesParcsByNumeroSerieInstalleAsync(string serial, TypeLigneParcEntity ask) {
            return base.Channel.GetLignesParcsByNumeroSerieInstalleAsync(serial, ask);
        }
        
        public MLigneParc ExpandLigneParc(MLigneParc ligneparc, TypeLigneParcEntity ask) {
            return base.Channel.ExpandLigneParc(ligneparc, ask);
        }
        
        public System.Threading.Tasks.Task<MLigneParc> ExpandLigneParcAsync(MLigneParc ligneparc, TypeLigneParcEntity ask) {
            return base.Channel.ExpandLigneParcAsync(ligneparc, ask);
        }
        
        public MParc ExpandParc(MParc parc, TypeLigneParcEntity ask) {
            return base.Channel.ExpandParc(parc, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> ExpandParcAsync(MParc parc, TypeLigneParcEntity ask) {
            return base.Channel.ExpandParcAsync(parc, ask);
        }
        
        public MParc ExpandParcByIds(long[] parcIds, TypeLigneParcEntity ask) {
            return base.Channel.ExpandParcByIds(parcIds, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> ExpandParcByIdsAsync(long[] parcIds, TypeLigneParcEntity ask) {
            return base.Channel.ExpandParcByIdsAsync(parcIds, ask);
        }
        
        public MParc GetParcByTiersMaintenancePivotId(long pivotid) {
            return base.Channel.GetParcByTiersMaintenancePivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersMaintenancePivotIdAsync(long pivotid) {
            return base.Channel.GetParcByTiersMaintenancePivotIdAsync(pivotid);
        }
        
        public MParc GetParcByTiersDetenteurPivotId(long pivotid) {
            return base.Channel.GetParcByTiersDetenteurPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdAsync(long pivotid) {
            return base.Channel.GetParcByTiersDetenteurPivotIdAsync(pivotid);
        }
        
        public MParc GetParcByTiersDetenteurPivotIdX(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurPivotIdX(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurPivotIdXAsync(pivotid, ask);
        }
        
        public MParc GetParcByTiersDetenteurPivotIdFilter(long pivotid, string morefilter) {
            return base.Channel.GetParcByTiersDetenteurPivotIdFilter(pivotid, morefilter);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdFilterAsync(long pivotid, string morefilter) {
            return base.Channel.GetParcByTiersDetenteurPivotIdFilterAsync(pivotid, morefilter);
        }
        
        public MParc GetParcByTiersDetenteurPivotIdFilterX(long pivotid, TypeLigneParcEntity ask, string morefilter) {
            return base.Channel.GetParcByTiersDetenteurPivotIdFilterX(pivotid, ask, morefilter);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurPivotIdFilterXAsync(long pivotid, TypeLigneParcEntity ask, string morefilter) {
            return base.Channel.GetParcByTiersDetenteurPivotIdFilterXAsync(pivotid, ask, morefilter);
        }
        
        public MParc GetParcByTiersDetenteurSiId(string siid) {
            return base.Channel.GetParcByTiersDetenteurSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurSiIdAsync(string siid) {
            return base.Channel.GetParcByTiersDetenteurSiIdAsync(siid);
        }
        
        public MParc GetParcByTiersDetenteurSiIdX(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurSiIdX(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurSiIdXAsync(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurSiIdXAsync(siid, ask);
        }
        
        public MParc GetParcByTiersDetenteurCode(string code) {
            return base.Channel.GetParcByTiersDetenteurCode(code);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurCodeAsync(string code) {
            return base.Channel.GetParcByTiersDetenteurCodeAsync(code);
        }
        
        public MParc GetParcByTiersDetenteurCodeX(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurCodeX(code, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersDetenteurCodeXAsync(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersDetenteurCodeXAsync(code, ask);
        }
        
        public MParc GetParcByTiersRevendeurPivotId(long pivotid) {
            return base.Channel.GetParcByTiersRevendeurPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurPivotIdAsync(long pivotid) {
            return base.Channel.GetParcByTiersRevendeurPivotIdAsync(pivotid);
        }
        
        public MParc GetParcByTiersRevendeurPivotIdX(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurPivotIdX(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurPivotIdXAsync(pivotid, ask);
        }
        
        public MParc GetParcByTiersRevendeurSiId(string siid) {
            return base.Channel.GetParcByTiersRevendeurSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurSiIdAsync(string siid) {
            return base.Channel.GetParcByTiersRevendeurSiIdAsync(siid);
        }
        
        public MParc GetParcByTiersRevendeurSiIdX(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurSiIdX(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurSiIdXAsync(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurSiIdXAsync(siid, ask);
        }
        
        public MParc GetParcByTiersRevendeurCode(string code) {
            return base.Channel.GetParcByTiersRevendeurCode(code);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurCodeAsync(string code) {
            return base.Channel.GetParcByTiersRevendeurCodeAsync(code);
        }
        
        public MParc GetParcByTiersRevendeurCodeX(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurCodeX(code, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersRevendeurCodeXAsync(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersRevendeurCodeXAsync(code, ask);
        }
        
        public MParc GetParcByTiersUtilisateurPivotId(long pivotid) {
            return base.Channel.GetParcByTiersUtilisateurPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurPivotIdAsync(long pivotid) {
            return base.Channel.GetParcByTiersUtilisateurPivotIdAsync(pivotid);
        }
        
        public MParc GetParcByTiersUtilisateurPivotIdX(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurPivotIdX(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurPivotIdXAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurPivotIdXAsync(pivotid, ask);
        }
        
        public MParc GetParcByTiersUtilisateurSiId(string siid) {
            return base.Channel.GetParcByTiersUtilisateurSiId(siid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurSiIdAsync(string siid) {
            return base.Channel.GetParcByTiersUtilisateurSiIdAsync(siid);
        }
        
        public MParc GetParcByTiersUtilisateurSiIdX(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurSiIdX(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurSiIdXAsync(string siid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurSiIdXAsync(siid, ask);
        }
        
        public MParc GetParcByTiersUtilisateurCode(string code) {
            return base.Channel.GetParcByTiersUtilisateurCode(code);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurCodeAsync(string code) {
            return base.Channel.GetParcByTiersUtilisateurCodeAsync(code);
        }
        
        public MParc GetParcByTiersUtilisateurCodeX(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurCodeX(code, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByTiersUtilisateurCodeXAsync(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByTiersUtilisateurCodeXAsync(code, ask);
        }
        
        public MParc GetParcPartageByTiersPivotId(long pivotid) {
            return base.Channel.GetParcPartageByTiersPivotId(pivotid);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcPartageByTiersPivotIdAsync(long pivotid) {
            return base.Channel.GetParcPartageByTiersPivotIdAsync(pivotid);
        }
        
        public MParc GetParcPartageByTiersPivotIdX(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcPartageByTiersPivotIdX(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcPartageByTiersPivotIdXAsync(long pivotid, TypeLigneParcEntity ask) {
            return base.Channel.GetParcPartageByTiersPivotIdXAsync(pivotid, ask);
        }
        
        public MParc BuildParcFromNumeroSerie(string serial) {
            return base.Channel.BuildParcFromNumeroSerie(serial);
        }
        
        public System.Threading.Tasks.Task<MParc> BuildParcFromNumeroSerieAsync(string serial) {
            return base.Channel.BuildParcFromNumeroSerieAsync(serial);
        }
        
        public MParc GetParcByCodeTiersHistoriqueX(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByCodeTiersHistoriqueX(code, ask);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByCodeTiersHistoriqueXAsync(string code, TypeLigneParcEntity ask) {
            return base.Channel.GetParcByCodeTiersHistoriqueXAsync(code, ask);
        }
        
        public MParc GetParcByCodeTiersHistorique(string code) {
            return base.Channel.GetParcByCodeTiersHistorique(code);
        }
        
        public System.Threading.Tasks.Task<MParc> GetParcByCodeTiersHistoriqueAsync(string code) {
            return base.Channel.GetParcByCodeTiersHistoriqueAsync(code);
        }
        
        public MElementConfig GetElementConfigByPivotId(long pivotid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigByPivotId(pivotid, ask);
        }
        
        public System.Threading.Tasks.Task<MElementConfig> GetElementConfigByPivotIdAsync(long pivotid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigByPivotIdAsync(pivotid, ask);
        }
        
        public MElementConfig GetElementConfigBySiId(string siid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigBySiId(siid, ask);
        }
        
        public System.Threading.Tasks.Task<MElementConfig> GetElementConfigBySiIdAsync(string siid, TypeElementConfigEntity ask) {
            return base.Channel.GetElementConfigBySiIdAsync(siid, ask);
        }
    }
}
