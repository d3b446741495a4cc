// Part 002's jobs, each through the part's own classes as the platform (example/Universe) calls them, on the
// `universe` database of the project's MariaDB (env MARIADB_PORT, default 3307). Reference rows are made once
// through the setup managers; every transfer a test needs is made by the test through the part's managers.
using System;
using System.Data;
using System.Linq;
using System.Text;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.PaymentElements;
using Raldevio.Universe.Payment.Services.WorkFlow;
using Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CompanyManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;
using Raldevio.Universe.Setup.Services.CountryManagement;
using Raldevio.Universe.Setup.Services.Parties;
using Universe;
using Xunit;

namespace Universe.Tests
{
    /// <summary>
    /// The static constructor runs once, before the first test, so every test can rely on the
    /// connection string and the reference rows. Tests share the static Run tag and counter, and
    /// the rows they save stay in the database.
    /// </summary>
    public class UniverseJobsTests
    {
        /// <summary>Marks what one run makes, so runs against the same database do not meet.</summary>
        static readonly string Run = (DateTime.UtcNow.Ticks / 10000000 % 1048576).ToString("X5");
        /// <summary>
        /// Counter appended to transaction numbers; static, so numbers stay distinct across all
        /// tests of one run.
        /// </summary>
        static int s_Number;

        static UniverseJobsTests()
        {
            // Must be set before any manager touches the database, which is why it comes first in
            // the static constructor.
            Database.ConnectionString = "Server=127.0.0.1;Port=" + (Environment.GetEnvironmentVariable("MARIADB_PORT") ?? "3307")
                + ";User ID=pay;Password=pay;Database=universe";
            // Each Ensure writes a reference row only when its code is missing, so later runs
            // reuse the rows of the first.
            Ensure(CurrencyManager.Instance, "EUR", c => { c.Code = "EUR"; c.DecimalPlaces = 2; });
            Ensure(CountryManager.Instance, "FR", c => { c.Code = "FR"; c.CurrencyCode = "EUR"; c.IsSEPA = true; });
            Ensure(CompanyManager.Instance, "C16", c => { c.Code = "C16"; c.Description = "Company 16"; });
            Ensure(BranchManager.Instance, "B16", b => { b.Code = "B16"; b.BicCode = "BANKFRPP"; });
            Ensure(ThirdPartyManager.Instance, "T16", t => { t.Code = "T16"; t.Description = "Supplier 16"; t.ResidentFlag = true; });
            // A16 is the usual debit account, A16B the internal payee account, and S16 the debit
            // account of the SEPA checks. All three are French, in euro, at branch B16.
            foreach (string acc in new[] { "A16", "A16B", "S16" })
                Ensure(BankAccountManager.Instance, acc, a => { a.Code = acc; a.CompanyCode = "C16"; a.BranchCode = "B16"; a.CurrencyCode = "EUR"; a.CountryCode = "FR"; a.BICCode = "BANKFRPP"; });
            // Payee accounts with no company: P16 in France and P16D in Germany, each with its own
            // BIC. The SEPA checks compare them with S16's country.
            foreach (var (acc, country, bic) in new[] { ("P16", "FR", "BANKFRPQ"), ("P16D", "DE", "BANKDEFF") })
                Ensure(BankAccountManager.Instance, acc, a => { a.Code = acc; a.CountryCode = country; a.BICCode = bic; });
            // One transaction code per category, with the category's enum name as its description.
            foreach (var kv in Codes)
                Ensure(TransactionCodeManager.Instance, kv.Item1, t => { t.Code = kv.Item1; t.Description = kv.Item2.ToString(); t.TransactionType = kv.Item2; });
        }

        /// <summary>
        /// Although declared after the static constructor, this initializer runs before the
        /// constructor body, as C# runs static field initializers first, so the loop above sees the
        /// filled array.
        /// </summary>
        static readonly (string, TransactionCategories)[] Codes =
        {
            ("D16", TransactionCategories.Domestic), ("I16", TransactionCategories.International), ("M16", TransactionCategories.Commercial),
            ("Y16", TransactionCategories.DomesticTreasury), ("Z16", TransactionCategories.InternationalTreasury), ("O16", TransactionCategories.PaymentsOrder),
        };

        static void Ensure<TE, TD, TF>(BaseEntityManagerWithDefAccessor<TE, TD, string, TF> m, string code, Action<TE> fill)
            where TE : BaseBaseEntity, new() where TD : DataSet, new() where TF : BaseFilter, new()
        {
            // Looks the code up first; on a hit nothing is written, which keeps the constructor
            // repeatable against a filled database.
            if (m.GetInstance(code) != null) return;
            TE e = m.GetNewInstance();
            fill(e);
            m.SaveInstanceChangesToDataSet(e);
            m.SaveAllChangesToDB();
        }

        static TE Save<TE, TD, TF, TA>(PaymentEntityManager<TE, TD, TF, TA> m, TE transfer)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            // Saving takes two steps, entity to dataset and then dataset to database. The same
            // object is returned, and callers read PaymentID from it afterwards, expecting a key
            // above zero.
            m.SaveInstanceChangesToDataSet(transfer);
            m.SaveAllChangesToDB();
            return transfer;
        }

        static TE Load<TE, TD, TF, TA>(PaymentEntityManager<TE, TD, TF, TA> m, int id)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            var f = new TF();
            // Filters on the entity key alone. GetInstance then gives null when no row matched,
            // which the delete checks rely on.
            f.AddExpression(f.KeyFilter == id);
            m.Load(f);
            return m.GetInstance(id);
        }

        /// <summary>A new transfer of the code's category with the values every kind has.</summary>
        static TE New<TE, TD, TF, TA>(PaymentEntityManager<TE, TD, TF, TA> m, string code, string reference, decimal amount)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            TE e = m.GetNewInstance();
            var t = (IPaymentBaseEntity)e;
            t.TransactionCode = code;
            // Code, Run and a two-digit counter: with Run 0A3F2 and the sixth call, a D16 transfer
            // becomes D160A3F206. Run is seconds modulo 2^20, so it always fits five hex digits.
            t.TransactionNumber = code + Run + (++s_Number).ToString("00");
            t.Reference = reference;
            t.CompanyCode = "C16";
            t.DebitAccount = "A16";
            t.DebitAccountID = 1;
            t.CurrencyCode = "EUR";
            t.Amount = amount;
            // A fixed date, so values compared later don't depend on the day of the run.
            t.TransactionDate = t.ValueDate = new DateTime(2026, 12, 1);
            // Only kinds implementing these interfaces get branch and applicant, an internal payee
            // account or an external payee, so one helper serves every transfer kind.
            if (e is ITypedPaymentBaseEntity typed) { typed.IssuingBranch = "B16"; typed.ApplicantCode = "C16"; }
            if (e is IPOInternalBaseEntity i) { i.CmpPayeeCode = "C16"; i.CmpPayeeAccount = "A16B"; }
            if (e is IPaymentExternalBaseEntity x) { x.THPPayeeCode = "T16"; x.THPPayeeCurrencyCode = "EUR"; }
            return e;
        }

        static int Count(string sql, object key) =>
            Convert.ToInt32(Database.Instance.ExecuteScalar(sql, new[] { new System.Collections.Generic.KeyValuePair<string, object>("@k", key) }));

        // Create, load, save and delete a transfer of each kind, through a manager of that kind.
        [Theory]
        [InlineData("domestic"), InlineData("international"), InlineData("commercial"), InlineData("domestic-treasury"), InlineData("international-treasury"), InlineData("order")]
        public void TransferOfEachKind_IsCreatedLoadedSavedAndDeleted(string kind)
        {
            // Each kind maps to its manager, its transaction code and the table holding its extra
            // row. Payment orders have no such table, so that check is skipped for them.
            switch (kind)
            {
                case "domestic": Crud(() => new DomesticTransferManager(), "D16", "DOMESTIC_TRANSFER"); break;
                case "international": Crud(() => new InternationalTransferManager(), "I16", "INTERNAT_TRANSFER"); break;
                case "commercial": Crud(() => new CommercialTransferManager(), "M16", "COMMERC_TRANSFER"); break;
                case "domestic-treasury": Crud(() => new DomesticTreasuryTransferManager(), "Y16", "CASH_TRANSFER"); break;
                case "international-treasury": Crud(() => new InternationalTreasuryTransferManager(), "Z16", "INTRAGRP_TRANSFER"); break;
                default: Crud(() => new PaymentOrderManager(), "O16", null); break;
            }
        }

        static void Crud<TE, TD, TF, TA>(Func<PaymentEntityManager<TE, TD, TF, TA>> manager, string code, string childTable)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            // Every step uses a new manager, so what it reads comes from its own load rather than
            // from instances an earlier manager already holds.
            var m = manager();
            var saved = (IPaymentBaseEntity)Save(m, New(m, code, "CRUD" + Run, 125.5m));
            int id = saved.PaymentID;
            Assert.True(id > 0);
            // The kind's extra row is keyed by the transaction number in PAYMENT_CODE, and exactly
            // one must exist.
            if (childTable != null) Assert.Equal(1, Count("SELECT COUNT(*) FROM " + childTable + " WHERE PAYMENT_CODE = @k", saved.TransactionNumber));

            var m2 = manager();
            var loaded = (IPaymentBaseEntity)Load(m2, id);
            Assert.Equal(new object[] { "CRUD" + Run, 125.5m, "EUR", code }, new object[] { loaded.Reference, loaded.Amount, loaded.CurrencyCode, loaded.TransactionCode });
            loaded.Amount = 99m;
            Save(m2, (TE)loaded);
            // A third manager reloads the row to show that the amount change reached the database.
            Assert.Equal(99m, ((IPaymentBaseEntity)Load(manager(), id)).Amount);

            var m3 = manager();
            // The row is loaded into m3 first, so m3 holds the instance it then deletes.
            Load(m3, id);
            m3.DeleteInstance(id);
            m3.SaveAllChangesToDB();
            Assert.Null(Load(manager(), id));
            // Checks the PAYMENT table itself, not only the manager, so the delete must reach the
            // database.
            Assert.Equal(0, Count("SELECT COUNT(*) FROM PAYMENT WHERE PAYMENT_ID = @k", id));
        }

        // The invoices of a commercial transfer, receipts counted against payments.
        [Fact]
        public void CommercialTransfer_TotalsItsInvoices()
        {
            var m = new CommercialTransferManager();
            var transfer = Save(m, New(m, "M16", "INV" + Run, 70m));
            var invoices = new CommecialInvoicesManager();
            invoices.Load(new CommecialInvoicesFilter());
            // A 100 disbursement and a 30 receipt; the receipt counts against the payment, so the
            // expected total is 100 - 30 = 70.
            foreach (var (direction, amount) in new[] { (InvoiceDirection.Disbursement, 100m), (InvoiceDirection.Receipts, 30m) })
            {
                var invoice = invoices.GetNewInstance();
                invoice.TransactionNumber = transfer.TransactionNumber;
                // Invoices point at the transfer by transaction number and site, both copied from
                // the saved transfer.
                invoice.SiteNumber = transfer.SiteNumber;
                invoice.Type = "INV";
                invoice.Direction = direction;
                invoice.PaymentAmount = invoice.InvoiceAmount = amount;
                invoices.SaveInstanceChangesToDataSet(invoice);
            }
            invoices.SaveAllChangesToDB();
            var loaded = Load(new CommercialTransferManager(), transfer.PaymentID);
            // The total is read twice and must give 70 both times, so reading it does not change
            // it.
            Assert.Equal(new[] { 70m, 70m }, new[] { loaded.GetInvoicesTotal(), loaded.GetInvoicesTotal() });
        }

        // A transfer found by its reference, from the database; an unknown reference finds nothing.
        [Fact]
        public void GetEntityByReference_FindsTheSavedTransfer()
        {
            var m = new DomesticTransferManager();
            int id = Save(m, New(m, "D16", "FIND" + Run, 10m)).PaymentID;
            // Called through the interface on a manager that has loaded nothing, so the match must
            // come from the database. The result is the number of matches.
            IBasePaymentEntityManager fresh = new DomesticTransferManager();
            BaseEntity found;
            Assert.Equal(1, fresh.GetEntityByReference("FIND" + Run, out found));
            Assert.Equal(id, ((DomesticTransfer)found).PaymentID);
            Assert.Equal(0, fresh.GetEntityByReference("NONE" + Run, out found));
            // With no match the out entity is null and the count is 0.
            Assert.Null(found);
        }

        // Treasury transfers posted from a cash transaction (value date from its ledger entry) and from
        // a netting transaction; a cash transaction of a non-treasury code posts nothing.
        [Fact]
        public void TransferCreationService_PostsCashAndNettingTransactions()
        {
            var cash = new CashTransactionsManager();
            cash.Load(new CashTransactionFilter());
            // One cash transaction with the treasury code Y16 and one with the domestic code D16,
            // both dated 1 December.
            foreach (string trn in new[] { "Y16", "D16" })
            {
                var ct = cash.GetNewInstance();
                ct.CashTransactionCode = trn + Run;
                ct.SiteNumber = 1;
                ct.TransactionCode = trn;
                ct.Reference = "CASH" + Run;
                ct.TransactionDate = new DateTime(2026, 12, 1);
                ct.DebitAccountCode = "A16";
                ct.CreditAccountCode = "A16B";
                ct.CurrencyCode = "EUR";
                ct.TransactionAmount = 250m;
                cash.SaveInstanceChangesToDataSet(ct);
            }
            cash.SaveAllChangesToDB();
            var ledger = CashLedgerManager.Instance;
            ledger.Load();
            var entry = ledger.GetNewInstance();
            entry.SiteNumber = 1;
            entry.AccountCode = "A16";
            entry.ExtKey = "CPY16" + Run;
            // 3 December differs from the cash transaction's 1 December, so the value date
            // asserted below shows the date was taken from this ledger entry.
            entry.ValueDate = new DateTime(2026, 12, 3);
            ledger.SaveInstanceChangesToDataSet(entry);
            ledger.SaveAllChangesToDB();

            string code = "Y16" + Run, other = "D16" + Run;
            // code is passed by ref and then used as a transaction number in the filter below, so
            // it must hold the posted number after the call.
            Assert.True(new TransferCreationService().CreatePaiementFromCash(ref code, 1));
            // A cash transaction with a non-treasury code returns false.
            Assert.False(new TransferCreationService().CreatePaiementFromCash(ref other, 1));
            var netting = new NettingTransaction
            {
                TransactionCode = "Y16", TransactionNumber = "NET" + Run, Reference = "NET" + Run, TransactionDate = new DateTime(2026, 12, 5),
                DebitAccountCode = "A16", CreditAccountCode = "A16B", DebitAccountId = 1, CreditAccountId = 2, CurrencyCode = "EUR", TransactionAmount = 300m,
            };
            Assert.True(new TransferCreationService().CreatePaiementFromNettingTransaction(netting));
            // The netting transaction keeps its own number; the posted transfer's number comes
            // from PostedTransactionCode.
            Assert.Equal("NET" + Run, netting.TransactionNumber);

            var m = new DomesticTreasuryTransferManager();
            var f = new DomesticTreasuryTransferFilter();
            f.AddExpression(f.TransactionNumberFilter.In(code, netting.PostedTransactionCode));
            m.Load(f);
            // Ordered by amount, so the 250 cash posting comes first and the 300 netting posting
            // second.
            var posted = m.GetAccessorForAllInstances().OrderBy(t => t.Amount).ToList();
            Assert.Equal(new object[] { 250m, new DateTime(2026, 12, 3), "A16B", 300m, new DateTime(2026, 12, 5) },
                new object[] { posted[0].Amount, posted[0].ValueDate, posted[0].CmpPayeeAccount, posted[1].Amount, posted[1].ValueDate });
            Assert.False(string.IsNullOrEmpty(posted[0].Sealing_Key));
        }

        // An occasional beneficiary read from an import record and stored; a record without its mandatory
        // description, or with an identifier type and no identifier, is rejected on those fields; an update
        // record changes the stored beneficiary of the transaction.
        [Fact]
        public void OccasionalBeneficiary_IsImportedOrRejected()
        {
            // Ties each beneficiary to transaction OCC+Run, site 1, domestic category, the key the
            // later update uses to find the stored one.
            var properties = new OccasionalBeneficiaryTHPyProperties { TransactionNumber = "OCC" + Run, TransactionSiteNumber = 1, TransactionType = TransactionCategories.Domestic };
            // A full record, then one with an identifier type of 1 but no description and no
            // identifier, which must be rejected on exactly those two fields.
            foreach (var (description, identifier) in new[] { ("One-off payee", "ID123"), ((string)null, (string)null) })
            {
                var record = new IntegrationStructure();
                record["ImpExp_OccasionalBeneficiaryDescription"] = description;
                record["ImpExp_OccasionalBeneficiaryIdentifierType"] = 1;
                record["ImpExp_OccasionalBeneficiaryIdentifier"] = identifier;
                record["ImpExp_OccasionalBeneficiaryCountryCode"] = "FR";
                var import = new BaseBaseImportProcessor { ImportMode = ImportMode.Create };
                var manager = new BeneficiaryOccasionalThirdPartyManager();
                var processor = new OccasionalBeneficiaryProcessor(import, record, properties, manager);
                processor.PerformProcess(ImportMode.Create);
                var beneficiary = processor.OccasionalBeneficiary;
                Assert.Equal(new object[] { description, identifier, "FR", "OCC" + Run }, new object[] { beneficiary.Description, beneficiary.AdditionalIdentifier, beneficiary.Address.CountryCode, beneficiary.TransactionNumber });
                // Rejects are reduced to distinct field names in order, so a field named twice
                // counts once.
                Assert.Equal(description == null ? new[] { "ImpExp_OccasionalBeneficiaryDescription", "ImpExp_OccasionalBeneficiaryIdentifier" } : new string[0],
                    import.Rejects.Select(r => r.Value).Distinct().OrderBy(v => v).ToArray());
                // The rejected record is not saved, so only the first beneficiary is stored for
                // the update to find.
                if (description == null) continue;
                manager.SaveInstanceChangesToDataSet(beneficiary);
                manager.SaveAllChangesToDB();
            }
            var update = new IntegrationStructure();
            update["ImpExp_OccasionalBeneficiaryDescription"] = "Renamed payee";
            // The update record carries only a description, so the identifier ID123 and country FR
            // must come from the stored beneficiary.
            var updater = new OccasionalBeneficiaryProcessor(new BaseBaseImportProcessor { ImportMode = ImportMode.Update }, update, properties, new BeneficiaryOccasionalThirdPartyManager());
            Assert.True(updater.PerformProcess(ImportMode.Update));
            Assert.Equal(new object[] { "Renamed payee", "ID123", "FR" }, new object[] { updater.OccasionalBeneficiary.Description, updater.OccasionalBeneficiary.AdditionalIdentifier, updater.OccasionalBeneficiary.Address.CountryCode });
        }

        // A transfer's validator runs the general, status and format rules; the AFB160 format
        // allows a reference of 12 characters; a SEPA domestic transfer validates with a payee account of the
        // debit account's country, not with a foreign one, and is saved with its SEPA details.
        [Fact]
        public void Validator_AcceptsAValidTransferAndRejectsOneBreakingItsFormat()
        {
            var m = new DomesticTransferManager();
            var valid = New(m, "D16", "VAL" + Run, 10m);
            // "REFERENCE-OF-20CHARS" has 20 characters, beyond the 12 AFB160 allows, so it fails
            // only on the format rule.
            var tooLong = New(m, "D16", "REFERENCE-OF-20CHARS", 10m);
            foreach (var t in new[] { valid, tooLong })
            {
                t.Status = TransferStatus.Inserted;
                t.MethodOfPayment = DomesticMethodOfPayment.Standard;
                t.ProfileInfo.FormatType = (int)DomTransFormat.AFB160;
            }
            Assert.Equal(EntityValidationStatus.OK, valid.IsValid());
            Assert.True(valid.IsFormatValid());
            Assert.NotEqual(EntityValidationStatus.OK, tooLong.IsValid());
            Assert.False(tooLong.IsFormatValid());
            Assert.Contains("Reference", tooLong.Warnings);

            // one status validator checks two commercial transfers in turn; only the second lacks its reference
            var checker = PaymentCustomValidatorFactory.Instanstance.CreateStatusValidator(TransactionCategories.Commercial);
            var cm = new CommercialTransferManager();
            var noReference = New(cm, "M16", null, 0m);
            checker.Validate(New(cm, "M16", "REF" + Run, 0m));
            checker.Validate(noReference);
            Assert.Contains("Reference", noReference.Warnings);

            // a SEPA transfer in another currency than euro is refused; a valid SEPA transfer keeps, once saved
            // after a delete on the same manager, the BIC codes its validation copied; the deleted one none
            Func<string, DomesticTransfer> sepaTo = payee =>
            {
                var t = New(m, "D16", "SEPA" + Run, 10m);
                t.Status = TransferStatus.Inserted;
                t.MethodOfPayment = DomesticMethodOfPayment.Standard;
                t.ProfileInfo.FormatType = (int)DomTransFormat.SCTDOM;
                t.DebitAccount = "S16";
                t.DebitAccountID = AccountIDManagerBank.Instance.GetDefaultAccountID("S16", out _).DefaultItem.ItemID;
                t.THPPayeeAccountID = AccountIDManagerBank.Instance.GetDefaultAccountID(payee, out _).DefaultItem.ItemID;
                t.DebitAccountIDtype = t.CreditAccountIDtype = BafItemType.IBAN;
                return t;
            };
            var sepa = sepaTo("P16");
            var foreign = sepaTo("P16D");
            Assert.Equal(EntityValidationStatus.OK, sepa.IsValid());
            // P16D is German while S16 is French, so the domestic SEPA transfer is refused.
            Assert.NotEqual(EntityValidationStatus.OK, foreign.IsValid());
            Assert.Contains("allowed inside one country", foreign.Warnings);
            var dollars = sepaTo("P16");
            dollars.CurrencyCode = "USD";
            dollars.IsValid();
            Assert.Contains("Invalid currency", dollars.Warnings);
            // invoice lines 6 and 7 both filled pass when line 6 has at most five characters
            var shortLine6 = sepaTo("P16");
            shortLine6.Invoices.Line6 = "12345";
            shortLine6.Invoices.Line7 = "Line 7";
            Assert.Equal(EntityValidationStatus.OK, shortLine6.IsValid());
            // an AEB34_12 transfer takes issuer-paid and beneficiary-paid charges, not None
            foreach (var flag in new[] { DomesticAllocationOfCharges.Issuer, DomesticAllocationOfCharges.Beneficiary, DomesticAllocationOfCharges.None })
            {
                var aeb = sepaTo("P16");
                aeb.ProfileInfo.FormatType = (int)DomTransFormat.AEB34_12;
                aeb.DisbursementFlag = flag;
                aeb.IsValid();
                // The allocation-of-charges warning must appear for None and for neither other
                // flag.
                Assert.Equal(flag == DomesticAllocationOfCharges.None, aeb.Warnings.Contains("Allocation of charges"));
            }
            Save(m, valid);
            // valid is saved and then deleted on m; the next Save commits that delete together
            // with sepa.
            m.DeleteInstance(valid.PaymentID);
            Save(m, sepa);
            Func<string, object> bics = code => Database.Instance.ExecuteScalar("SELECT CONCAT_WS(',', DEB_ACC_BIC_CODE, CRE_ACC_BIC_CODE, BRANCH_ACC_BIC_CODE) FROM PAYMENT_SEPA_ADDINFO WHERE PAYMENT_CODE = @k",
                new[] { new System.Collections.Generic.KeyValuePair<string, object>("@k", code) });
            // CONCAT_WS skips NULL BICs. sepa stores the BICs of its debit account S16, payee
            // account P16 and branch B16. The deleted valid transfer has no row, so the query
            // gives null. Reloading sepa gives P16's BIC back.
            Assert.Equal(new object[] { "BANKFRPP,BANKFRPQ,BANKFRPP", null, "BANKFRPQ" },
                new[] { bics(sepa.TransactionNumber), bics(valid.TransactionNumber), Load(new DomesticTransferManager(), sepa.PaymentID).SEPAaddInfo.CreditAccountBICcode });
        }

        // An imported transfer checked against the reference data; an unknown code is named.
        [Fact]
        public void Specification_ChecksTheCodesOfAnImportedTransfer()
        {
            var m = new DomesticTransferManager();
            var transfer = New(m, "D16", "SPEC" + Run, 10m);
            var warnings = new StringBuilder();
            // The warnings text is passed as the assert message, so a failure shows which code was
            // not accepted.
            Assert.True(transfer.IsSatisfiedBy(warnings), warnings.ToString());
            transfer.CurrencyCode = "XQX";
            // A new StringBuilder, so the check reads only the warnings of the second call.
            Assert.False(transfer.IsSatisfiedBy(warnings = new StringBuilder()));
            Assert.Contains("XQX", warnings.ToString());
        }

        // Import options of a transaction code (code and type, then the code alone, else a default
        // option); an archived occasional third party by its transaction.
        [Fact]
        public void ImportOptions_AndArchivedThirdParty_AreFound()
        {
            var options = ImportOptionsManager.Instance;
            options.Load();
            // D16 gets an option by code and type and I16 by code alone (type None). Z16 has
            // neither and gets the default option, whose code is empty.
            foreach (var (code, type) in new[] { ("D16", TransactionCategories.Domestic), ("I16", TransactionCategories.None) })
            {
                var option = options.GetNewInstance();
                option.TransactionCode = code;
                option.TransactionType = (int)type;
                option.LevelFlag = ImportLevelFlag.Validated;
                options.SaveInstanceChangesToDataSet(option);
            }
            options.SaveAllChangesToDB();
            Func<string, ImportOption> find = code => options.FindImportOptions(TransactionCodeManager.Instance.GetInstance(code));
            Assert.Equal(new[] { "D16", "I16", "" }, new[] { find("D16").TransactionCode, find("I16").TransactionCode, find("Z16").TransactionCode });
            Assert.Equal(ImportLevelFlag.Validated, find("D16").LevelFlag);

            var archive = OccasionalThirdPartyArchManager.Instance;
            archive.Load();
            // a row of another category for the same transaction and site is not the one found
            var other = archive.GetNewInstance();
            other.TransactionNumber = "ARCH" + Run;
            other.SiteNumber = 1;
            other.TransactionType = TransactionCategories.International;
            other.Description = "Other payee";
            archive.SaveInstanceChangesToDataSet(other);
            var thp = archive.GetNewInstance();
            thp.TransactionNumber = "ARCH" + Run;
            thp.SiteNumber = 1;
            thp.TransactionType = TransactionCategories.Domestic;
            thp.Description = "One-off payee";
            archive.SaveInstanceChangesToDataSet(thp);
            archive.SaveAllChangesToDB();
            Assert.Equal("One-off payee", archive.SearchByTrnNumber("ARCH" + Run, TransactionCategories.Domestic, 1).Description);
            Assert.Equal("Other payee", archive.SearchByTrnNumber("ARCH" + Run, TransactionCategories.International, 1).Description);
            // An unknown transaction number gives null rather than an error.
            Assert.Null(archive.SearchByTrnNumber("NONE" + Run, TransactionCategories.Domestic, 1));
        }

        // The template of a transaction code, from the most to the least specific link; a treasury
        // template applied to a new transfer.
        [Fact]
        public void TemplateLink_IsFoundAndTheTemplateFillsATransfer()
        {
            var templates = new DomesticTreasuryTemplateManager();
            templates.Load(new DomesticTreasuryTemplateFilter());
            var template = templates.GetNewInstance();
            template.TemplateCode = "TPL" + Run;
            template.TransactionCode = "Y16";
            template.CurrencyCode = "EUR";
            template.DebitAccount = "A16";
            template.CmpPayeeAccount = "A16B";
            template.Reasons.Line1 = "Rent " + Run;
            templates.SaveInstanceChangesToDataSet(template);
            // The template is saved before the link, so the link's validation below finds its
            // template code.
            templates.SaveAllChangesToDB();

            var links = TransferModelLinkManager.Instance;
            var link = links.GetNewInstance();
            link.TransactionType = TransactionCategories.DomesticTreasury;
            // The link's code is the last four characters of Run, the value the lookups below
            // pass.
            link.TransactionCode = Run.Substring(1);
            link.CompanyCode = "C16";
            link.TemplateCode = "TPL" + Run;
            Assert.Equal(EntityValidationStatus.OK, link.Validator.Validate(link, EntityChangeType.AddNew));
            links.SaveInstanceChangesToDataSet(link);
            links.SaveAllChangesToDB();

            string code;
            // The lookup gives a branch and an account, and the link has only a company, so it
            // must still be found as a less specific match.
            Assert.True(links.TryGetTemplateCode(TransactionCategories.DomesticTreasury, Run.Substring(1), "C16", "B16", "A16", out code));
            Assert.Equal("TPL" + Run, code);
            // Same code and company under another category finds nothing.
            Assert.False(links.TryGetTemplateCode(TransactionCategories.International, Run.Substring(1), "C16", null, null, out code));

            var loaded = new DomesticTreasuryTemplateManager();
            var f = new DomesticTreasuryTemplateFilter();
            f.AddExpression(f.TemplateCodeFilter == "TPL" + Run);
            loaded.Load(f);
            var transfer = new DomesticTreasuryTransferManager().GetNewInstance();
            loaded.GetInstance("TPL" + Run, true).InitializeTransfer(transfer);
            // The template copies its transaction code, both accounts and its first reason line to
            // the new transfer.
            Assert.Equal(new[] { "Y16", "A16", "A16B", "Rent " + Run }, new[] { transfer.TransactionCode, transfer.DebitAccount, transfer.CmpPayeeAccount, transfer.Reasons.Line1 });
        }

        // The payment matrix runs for transaction 515 only: a due matrix line becomes a domestic transfer
        // valued at its expiry and the next expiry moves on a period, so a second run makes nothing.
        [Fact]
        public void PaymentMatrix_RunsForTransaction515Only()
        {
            var matrices = PaymentMatrixManager.Instance;
            var matrix = matrices.GetNewInstance();
            matrix.MatrixCode = matrix.Reference = "MAT" + Run;
            matrix.TransactionCode = "D16";
            matrix.PayerCode = matrix.ApplicantCode = "C16";
            matrix.DebitAccount = "A16";
            matrix.IssuingBranch = "B16";
            matrix.THPPayeeCode = "T16";
            matrix.CurrencyCode = "EUR";
            matrix.TransactionAmount = 42m;
            // Starts today with a one-month step, so the matrix is due on the first run, and the
            // next expiry should be a month ahead.
            matrix.StartDate = DateTime.Today;
            matrix.Frequency = FrequencyType.Monthly;
            matrix.Gap = 1;
            matrices.SaveInstanceChangesToDataSet(matrix);
            matrices.SaveAllChangesToDB();

            var processor = new PaymentMatrixProcessor();
            // Transaction 516 returns false and makes nothing.
            Assert.False(processor.ExecMatrix("516", "MAT" + Run));
            Assert.True(processor.ExecMatrix("515", "MAT" + Run));
            // The second 515 run still returns true but must make no transfer, since the next
            // expiry has moved on; the count of 1 below shows that.
            Assert.True(processor.ExecMatrix("515", "MAT" + Run));
            var m = new DomesticTransferManager();
            var f = new DomesticTransferFilter();
            f.AddExpression(f.ReferenceFilter == "MAT" + Run);
            m.Load(f);
            var made = m.GetAccessorForAllInstances().ToList();
            // The transfer takes the matrix's amount, accounts, payee and branch, is valued today
            // and has Matrix as its source.
            Assert.Equal(new object[] { 1, 42m, DateTime.Today, "A16", "T16", "B16", TransferSourceType.Matrix },
                new object[] { made.Count, made[0].Amount, made[0].ValueDate, made[0].DebitAccount, made[0].THPPayeeCode, made[0].IssuingBranch, made[0].Source.Type });
            // Reloads the matrices so that NextExpiry is read as the processor stored it.
            matrices.Load();
            Assert.Equal(DateTime.Today.AddMonths(1), matrices.GetInstance("MAT" + Run).NextExpiry);
        }

        // The profile of a company and of a third party; a payee without a profile of its own
        // falls back, its conditions dropped one by one, to the company's.
        [Fact]
        public void PaymentProfile_IsResolvedForACompanyAndAThirdParty()
        {
            var profiles = PaymentProfileManager.Instance;
            foreach (var (payee, format) in new[] { ((string)null, 11), ("T16", 12) })
            {
                var p = profiles.GetNewInstance();
                p.TransactionCode = "D16";
                // The branch B+Run makes the profile keys unique to this run.
                p.BranchCode = "B" + Run;
                p.PayerCode = "C16";
                p.ThpPayeeCode = payee;
                // Format 11 marks the company profile (no payee) and 12 the profile of payee T16,
                // so the results below show which one was chosen.
                p.ProfileInfo.FormatType = format;
                profiles.SaveInstanceChangesToDataSet(p);
            }
            profiles.SaveAllChangesToDB();
            var company = new CompanyProfileParams { TransactionCode = "D16", BranchCode = "B" + Run, PayerCode = "C16" };
            Assert.Equal(11, profiles.GetCompanyProfileInfo(company).FormatType);
            Func<string, ThpProfileParams> thp = payee => new ThpProfileParams { TransactionCode = "D16", BranchCode = "B" + Run, PayerCode = "C16", ThpPayeeCode = payee };
            Assert.Equal(12, profiles.GetThpProfileInfo(thp("T16")).FormatType);
            // T99 has no profile of its own, so the lookup falls back to the company's format 11.
            Assert.Equal(11, profiles.GetThpProfileInfo(thp("T99")).FormatType);
        }

        // The setup lists as their managers read them, against their tables; a company suffix found by
        // its codes, a duplicate only for another record than itself, and refused by the suffix's validator.
        [Fact]
        public void SetupLists_MatchTheirTables_AndASuffixIsFoundByItsCodes()
        {
            var suffixes = CompanySuffixManager.Instance;
            var suffix = suffixes.GetNewInstance();
            suffix.CompanyCode = "C16";
            // The last three characters of Run, unique to this run for company C16.
            suffix.Suffix = Run.Substring(2);
            suffix.Description = "Suffix " + Run;
            suffixes.SaveInstanceChangesToDataSet(suffix);
            suffixes.SaveAllChangesToDB();
            Assert.Equal("Suffix " + Run, suffixes.GetCompanySuffixByCompanySuffixCodes("C16", Run.Substring(2)).Description);
            Assert.True(suffixes.IsSuffixesForCompanyExist("C16"));
            // Id 0 belongs to no saved suffix, so the stored one counts as a duplicate; with its
            // own SuffixID it does not.
            Assert.True(suffixes.IsSuffixAlreadyExists(0, "C16", Run.Substring(2)));
            Assert.False(suffixes.IsSuffixAlreadyExists(suffix.SuffixID, "C16", Run.Substring(2)));
            var duplicate = suffixes.GetNewInstance();
            duplicate.CompanyCode = "C16";
            duplicate.Suffix = Run.Substring(2);
            Assert.Equal(EntityValidationStatus.Failed, duplicate.Validator.Validate(duplicate, EntityChangeType.AddNew));
            // The validator names both key fields, each with the same message.
            Assert.Equal(new[] { "CompanyCode: The company suffix is not unique", "Suffix: The company suffix is not unique" }, duplicate.Errors);

            Ensure(InvoiceTypeManager.Instance, "V16", t => { t.Code = "V16"; t.Description = "Invoice 16"; });
            // The row is inserted only when C16 has none, so reruns add nothing.
            if (Count("SELECT COUNT(*) FROM GRP_RULES_TRANSFER WHERE CMP_CODE = @k", "C16") == 0)
                Database.Instance.ExecuteNonQuery("INSERT INTO GRP_RULES_TRANSFER (TRANSACTION_CODE, CMP_CODE, MAX_LIGNES) VALUES ('D16', @k, 50)",
                    new[] { new System.Collections.Generic.KeyValuePair<string, object>("@k", "C16") });
            // Each list is reloaded so it reflects the rows just written.
            CompanySuffixManager.Instance.Load();
            CommercialFunctionManager.Instance.Load();
            FormatManager.Instanse.Load();
            InvoiceTypeManager.Instance.Load();
            ConstitutionRuleManager.Instance.Load();
            Assert.Equal(
                new[] { "PAY_SUFFIXES", "TRADING_FUNCTIONS", "PAY_FORMATS", "INVOICE_TYPES", "GRP_RULES_TRANSFER" }.Select(t => Count("SELECT COUNT(*) FROM " + t + " WHERE @k = 1", 1)),
                new[] { CompanySuffixManager.Instance.GetAccessorForAllInstances().Count, CommercialFunctionManager.Instance.GetAccessorForAllInstances().Count,
                    FormatManager.Instanse.GetAccessorForAllInstances().Count, InvoiceTypeManager.Instance.GetAccessorForAllInstances().Count,
                    ConstitutionRuleManager.Instance.GetAccessorForAllInstances().Count });
        }
    }
}
