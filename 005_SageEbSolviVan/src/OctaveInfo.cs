/*
 * Checks a customer code against remote tiers and commerce SOAP services and reports the results
 * through properties: the company name, an invoice address, and two flags about the product lines
 * the customer holds. Each public method first resets EbicsTS and Inactif, then creates new
 * service clients and looks up the tiers by code. It copies RaisonSociale and then queries that
 * tiers' product lines with text filters on product reference and deletion status.
 * ValidateOctaveInfo reports failure by throwing exceptions with French messages, while
 * ValidateOctaveInfo2 and GetOctaveInfo return false and store the message in LastException.
 */
using System.Net;
using Sage.Eb.SolviVan.MCommerceSoap;
using Sage.Eb.SolviVan.MTiersSoap;

namespace Sage.Eb.SolviVan
{
    /// <summary>
    /// The properties hold the outcome of the last call. Only EbicsTS and Inactif are reset at the
    /// start of each call, so RaisonSociale and the address fields can still hold values from an
    /// earlier customer.
    /// </summary>
    public class OctaveInfo
    {

        /// <summary>
        /// Starts empty and is written only by the failure paths of ValidateOctaveInfo2 and
        /// GetOctaveInfo. A later successful call leaves the previous message in place.
        /// </summary>
        private string _LastException = "";

        #region Constructor
        public OctaveInfo()
        {
            // use TLS or needed
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12 | SecurityProtocolType.Tls13;
            this.EbicsTS = false;
            this.Inactif = false;
        }
        #endregion

        #region Properties 
        public string RaisonSociale { get; set; }

        public string Adresse1 { get; set; }

        public string Adresse2 { get; set; }

        public string Adresse3 { get; set; }

        public string CodePostal { get; set; }

        public string Ville { get; set; }

        public string Pays { get; set; }

        public bool EbicsTS { get; set; }

        public bool Inactif { get; set; }

        public string LastException
        {
            get
            {
                return _LastException;
            }
        }
        #endregion

        #region method
        /// <summary>
        /// Returns 0 whenever it returns normally, and every failure is an exception. A non-empty
        /// serial number takes precedence. If it matches, the invoice number is ignored. If it does
        /// not match, the method throws without trying the invoice.
        /// </summary>
        public int ValidateOctaveInfo(string octaveid, string serialnumber, string facturenumber)
        {
            this.EbicsTS = false;
            this.Inactif = false;
            try
            {
                // check serial number else check facture number
                bool Matched_SerialNumber = false;
                bool Matched_FactureNumber = false;

                string strWhere;

                // get all enterprise
                SMCommerceClient SMCom = new SMCommerceClient();
                SMTiersClient SMTiers = new SMTiersClient();

               // search the octave id
                MTiers MiersInfo = SMTiers.GetTiersByTiersCodeTiers(octaveid, TypeTiersEntity.Simple);
                if (MiersInfo == null)
                {
                    throw new System.Exception("Cet OctaveID n'existe pas !");
                }
                this.RaisonSociale = MiersInfo.RaisonSociale;

                // search the serial number
                if(!string.IsNullOrEmpty(serialnumber))
                {
                    MTiers MiersInfoSN = SMTiers.GetTiersByNumeroSerie(serialnumber, TypeTiersEntity.Simple);
                    // Finding a tiers by serial number is not enough. It must also have the same
                    // CodeTiers as octaveid, and this string comparison is case-sensitive.
                    if(MiersInfoSN != null && MiersInfoSN.CodeTiers ==octaveid)
                    {
                        Matched_SerialNumber = true;
                    }
                    else
                    {
                        throw new System.Exception("Le numéro de série est incorrect !");
                    }

                }

                if (Matched_SerialNumber== true)
                {
                    // search the equipement
                    strWhere = "(HeaderCameleonReferenceProduit=\"S1ICL0199\" and isdeleted=false)";
                    // The first product reference is tried first, and finding it sets EbicsTS.
                    // Otherwise the second reference must exist, or the method throws. Finding
                    // only the second reference leaves EbicsTS false but still counts as success.
                    MParc MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                    if (MParcInfo != null)
                    {
                        this.EbicsTS = true;
                    }
                    else
                    {
                        // search the service
                        strWhere = "(HeaderCameleonReferenceProduit=\"GPMSC0031\" and isdeleted=false)";
                        MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                        if (MParcInfo == null)
                        {
                            throw new System.Exception("Le produit Orvane Flux bancaires n'est pas accessible par votre licence.");
                        }
                    }
                    
                }
                else
                {
                    //else check facture exist and equipement exist.
                    if (!string.IsNullOrEmpty(facturenumber))
                    {
                        // The invoice is first loaded with the Simple entity type to compare its
                        // billed tiers. The address fields are filled only when that comparison
                        // fails and the invoice is reloaded to read the payer tiers. They are
                        // filled whether or not the payer matches.
                        MPiece MPieceInfo = SMCom.GetPieceByNumPiece(facturenumber, TypePieceEntity.Simple);
                        if (MPieceInfo != null)
                        {
                            if ((MPieceInfo.TiersFacture != null) && (MPieceInfo.TiersFacture.CodeTiers == octaveid))
                            {
                                Matched_FactureNumber = true;
                            }
                            else
                            {
                               
                                MPieceInfo = SMCom.GetPieceByNumPiece(facturenumber, TypePieceEntity.FillTiersPayeur);
                                if (MPieceInfo != null)
                                {
                                    this.Adresse1 = MPieceInfo.LigneAdresse1;
                                    this.Adresse2 = MPieceInfo.LigneAdresse2;
                                    this.Adresse3 = MPieceInfo.LigneAdresse3;
                                    this.CodePostal = MPieceInfo.CodePostal;
                                    this.Ville = MPieceInfo.Ville;
                                    this.Pays = MPieceInfo.Pays;
                                    if ((MPieceInfo.TiersPayeur != null) && (MPieceInfo.TiersPayeur.CodeTiers == octaveid))
                                    {
                                        Matched_FactureNumber = true;
                                    }
                                }

                            }
                            // MPieceInfo is non-null here, because both branches that set the
                            // match flag first checked it.
                            if (Matched_FactureNumber == true)
                            {
                                // search the piece
                                strWhere = "(FinanceFacture_PivotId = " + MPieceInfo.PivotId + " and HeaderCameleonReferenceProduit=\"S1ICL0199\" and isdeleted = false)";
                                MParc MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                                if (MParcInfo != null)
                                {
                                    this.EbicsTS = true;
                                }
                                else
                                {
                                    // search the service
                                    strWhere = "(FinanceFacture_PivotId = " + MPieceInfo.PivotId + " and HeaderCameleonReferenceProduit=\"GPMSC0031\" and isdeleted = false)";
                                    MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                                    if (MParcInfo == null)
                                    {
                                        throw new System.Exception("Le produit Orvane Flux bancaires n'est pas accessible par votre licence.");
                                    }
                                }

                            }
                        }
                    }
                    // This exception covers an empty invoice number, an invoice that is not found,
                    // and an invoice whose billed and payer tiers both differ from octaveid.
                    if (Matched_FactureNumber == false)
                    {
                        throw new System.Exception("Le numéro de facture est incorrect !");
                    }
                }


            }
            catch (System.Exception ex)
            {
                // Every exception, including those thrown above, reaches the caller.
                throw ex;
            }
            return 0;
        }

        /// <summary>
        /// Checks a single product reference. It returns true, with EbicsTS set, only when the
        /// tiers exists and holds a non-deleted line for that reference. Every failure is turned
        /// into false plus a LastException message.
        /// </summary>
        public bool ValidateOctaveInfo2(string octaveid)
        {
            this.EbicsTS = false;
            this.Inactif = false;
            try
            {
                // get all enterprise
                 SMTiersClient SMTiers = new SMTiersClient();

                // search the octave id
                MTiers MiersInfo = SMTiers.GetTiersByTiersCodeTiers(octaveid, TypeTiersEntity.Simple);
                if (MiersInfo == null)
                {
                    _LastException = "Cet OctaveID n'existe pas !";
                    return (false);
                }
                this.RaisonSociale = MiersInfo.RaisonSociale;

                // search the equipement
                string strWhere = "(HeaderCameleonReferenceProduit=\"S1KSA0004\" and isdeleted=false)";
                MParc MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                if (MParcInfo != null)
                {
                    this.EbicsTS = true;
                }
                else
                {
                     // This throw is caught just below and turned into a stored message and a
                     // false return.
                     throw new System.Exception("Le produit Orvane Flux bancaires n'est pas accessible par votre licence.");
                }

                return (true);

            }
            catch (System.Exception ex)
            {
                _LastException = ex.Message;
                return (false);
            }
        }

        /// <summary>
        /// Returns true whenever the tiers exists, even when it holds none of the product
        /// references. In that case both flags stay false, so callers must read EbicsTS and not
        /// just the return value.
        /// </summary>
        public bool GetOctaveInfo(string octaveid)
        {
            this.EbicsTS = false;
            this.Inactif = false;
            try
            {
                // get all enterprise
                SMTiersClient SMTiers = new SMTiersClient();

                // search the octave id
                MTiers MiersInfo = SMTiers.GetTiersByTiersCodeTiers(octaveid, TypeTiersEntity.Simple);
                if (MiersInfo == null)
                {
                    _LastException = "Cet OctaveID n'existe pas !"; 
                    return (false);
                }
                this.RaisonSociale = MiersInfo.RaisonSociale;

                // search the equipement
                string strWhere = "((HeaderCameleonReferenceProduit=\"S1ICL0199\" or HeaderCameleonReferenceProduit=\"S1KSA0004\") and isdeleted=false)";
                MParc MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);
                if (MParcInfo != null)
                {
                    this.EbicsTS = true;

                    // search the service (inactif)
                    strWhere = "((HeaderCameleonReferenceProduit=\"S1ICL0199\" or HeaderCameleonReferenceProduit=\"S1KSA0004\") and isdeleted=false and  FinanceStatutPaiement=\"100000001\" and (LifeTimeEtat =\"279640000\" or LifeTimeEtat=\"279640001\"))";
                    MParcInfo = SMTiers.GetParcByTiersDetenteurPivotIdFilterX(MiersInfo.PivotId, TypeLigneParcEntity.Simple, strWhere);

                    // Inactif is true when none of the lines matches the narrower filter. For
                    // example, if a customer holds one matching line but with a different payment
                    // status, EbicsTS is true and Inactif is true.
                    this.Inactif = (MParcInfo == null);
                }


                return (true);

            }
            catch (System.Exception ex)
            {
                // Exceptions from creating the client or from the service calls end up here, and
                // only their message is kept.
                _LastException = ex.Message;
                return (false);
            }
        }

        #endregion

    }
}
