// Example host of part 002 (the payment services): does the application platform's part and no more.
// It opens the framework stand-in's database and, by a command-line verb, calls the part's own classes
// for one job and prints what they give back. Usage: mono Universe.exe [-db=<connection string>] <verb> ...
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow;
using Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.Services.PaymentElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CompanyManagement;
using Raldevio.Universe.Setup.Services.Parties;

namespace Universe
{
    /// <summary>
    /// Main sets Database.ConnectionString once, before any manager is created, and then hands the
    /// verb to Run. Run either handles the verb itself or passes it on to Transfers, Setup or Add.
    /// Every job fills objects through Assign, which sets properties by reflection from Prop=value
    /// arguments, and reports results through Print. The return value of a job becomes the exit
    /// code.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The usage text is printed when no verb is given, and again whenever a verb, kind or list
        /// name is not recognised.
        /// </summary>
        const string Usage = @"verbs (kind: domestic, international, commercial, domestic-treasury, international-treasury, order):
  create <kind> Prop=value...        load <kind> <id>        save <kind> <id> Prop=value...      delete <kind> <id>
  invoice-add <commercial id> Prop=value...                  find <kind> <reference>
  validate <kind> <id> Prop=value... check-import <kind> <id>
  from-cash <cash transaction code> <site>                   from-netting Prop=value...
  import-beneficiary <trn number> <site> <category> ImpExp_Field=value...
  import-options <transaction code>  archived-thp <trn number> <category> <site>
  template-code <category> <trn code> [company] [branch] [account]
  template-apply <domestic-treasury|international-treasury> <template code>
  matrix <trx id> <matrix code>...
  profile <company|thp> Prop=value...
  setup <suffixes|functions|formats|invoice-types|rules>
  add <company|branch|account|third-party|transaction-code|cash-transaction|cash-ledger|suffix|function|invoice-type|
       format|option|archived-thp|link|profile|domestic-template|international-template|matrix> Prop=value...";

        static int Main(string[] args)
        {
            var rest = args.ToList();
            // Only the first -db= argument is taken out of rest, and it can appear anywhere in the
            // list. Any second -db= stays behind as an ordinary argument. Substring(4) strips the
            // prefix, so "-db=Server=x" gives "Server=x".
            string db = rest.FirstOrDefault(a => a.StartsWith("-db="));
            if (db != null) rest.Remove(db);
            // The connection string is chosen in this order: the -db value, then the "Universe"
            // app setting, then the value Database.ConnectionString already holds.
            Database.ConnectionString = db != null ? db.Substring(4) : ConfigurationManager.AppSettings["Universe"] ?? Database.ConnectionString;
            // The exit codes are 2 when no verb is given, 0 when the job returns true, 1 when it
            // returns false, and 3 when it throws. The case of 3 includes a verb given too few
            // arguments, since indexing a past its end throws here.
            if (rest.Count == 0) { Console.WriteLine(Usage); return 2; }
            try { return Run(rest[0], rest.Skip(1).ToArray()) ? 0 : 1; }
            catch (Exception e) { Console.Error.WriteLine(e); return 3; }
        }

        static bool Run(string verb, string[] a)
        {
            switch (verb)
            {
                // These seven verbs share one path: a[0] is the kind, and the remaining arguments
                // go to Transfers.
                case "create": case "load": case "save": case "delete": case "find": case "validate": case "check-import":
                    return Transfers(verb, a[0], a.Skip(1).ToArray());
                case "invoice-add":
                    {
                        // The commercial transfer is loaded by id, and the invoice list is loaded
                        // with an empty filter before GetNewInstance is called. The transfer's
                        // TransactionNumber and SiteNumber are copied onto the invoice before
                        // Assign runs, so arguments can still override them.
                        var transfer = Load(new CommercialTransferManager(), a[0]);
                        var invoices = new CommecialInvoicesManager();
                        invoices.Load(new CommecialInvoicesFilter());
                        var invoice = invoices.GetNewInstance();
                        invoice.TransactionNumber = transfer.TransactionNumber;
                        invoice.SiteNumber = transfer.SiteNumber;
                        Assign(invoice, a.Skip(1));
                        invoices.SaveInstanceChangesToDataSet(invoice);
                        invoices.SaveAllChangesToDB();
                        Print(invoice);
                        return true;
                    }
                case "from-cash":
                    {
                        string code = a[0];
                        // code is passed by ref, so the TransactionNumber printed is whatever
                        // CreatePaiementFromCash leaves in it. The site in a[1] must parse as a
                        // short, or the call throws.
                        bool ok = new TransferCreationService().CreatePaiementFromCash(ref code, short.Parse(a[1]));
                        Console.WriteLine("Created=" + ok + " TransactionNumber=" + code);
                        return ok;
                    }
                case "from-netting":
                    {
                        // The netting source is built only from Prop=value arguments. Any property
                        // not named keeps its default: null strings, zero numbers and
                        // DateTime.MinValue.
                        var source = new NettingTransaction();
                        Assign(source, a);
                        bool ok = new TransferCreationService().CreatePaiementFromNettingTransaction(source);
                        Console.WriteLine("Created=" + ok);
                        Print(source);
                        return ok;
                    }
                case "import-beneficiary":
                    {
                        var structure = new IntegrationStructure();
                        // The first three arguments are positional: trn number, site and category.
                        // Only the arguments after them become integration fields, and Pairs drops
                        // any that has no '=' or starts with '='.
                        foreach (var kv in Pairs(a.Skip(3))) structure[kv.Key] = kv.Value;
                        var processor = new BaseBaseImportProcessor { ImportMode = ImportMode.Create };
                        var properties = new OccasionalBeneficiaryTHPyProperties { TransactionNumber = a[0], TransactionSiteNumber = short.Parse(a[1]), TransactionType = Category(a[2]) };
                        var manager = new BeneficiaryOccasionalThirdPartyManager();
                        var beneficiaryProcessor = new OccasionalBeneficiaryProcessor(processor, structure, properties, manager);
                        bool ok = beneficiaryProcessor.PerformProcess(ImportMode.Create);
                        beneficiaryProcessor.StoreRejects();
                        // The import counts as successful only if PerformProcess returned true and
                        // no rejects are left once StoreRejects has run. The occasional
                        // beneficiary is saved only in that case; otherwise all of its changes are
                        // rejected.
                        ok &= processor.Rejects.Count == 0;
                        if (ok) { manager.SaveInstanceChangesToDataSet(beneficiaryProcessor.OccasionalBeneficiary); manager.SaveAllChangesToDB(); } else beneficiaryProcessor.RejectAllChanges();
                        Console.WriteLine("Imported=" + ok);
                        foreach (var reject in processor.Rejects) Console.WriteLine("Reject " + reject.Key + " " + reject.Value);
                        Print(beneficiaryProcessor.OccasionalBeneficiary);
                        return ok;
                    }
                case "import-options":
                    // This verb returns true whatever FindImportOptions gives back, and Print
                    // shows "(none)" for a null result.
                    Print(ImportOptionsManager.Instance.FindImportOptions(TransactionCodeManager.Instance.GetInstance(a[0], true)));
                    return true;
                case "archived-thp":
                    {
                        // Success here means only that a row came back.
                        var thp = OccasionalThirdPartyArchManager.Instance.SearchByTrnNumber(a[0], Category(a[1]), short.Parse(a[2]));
                        Print(thp);
                        return thp != null;
                    }
                case "template-code":
                    {
                        string template;
                        // Company, branch and account are optional, because Arg gives null for any
                        // missing argument. For example, "template-code Domestic T1 C1" passes
                        // company "C1", with branch and account null.
                        bool found = TransferModelLinkManager.Instance.TryGetTemplateCode(Category(a[0]), a[1], Arg(a, 2), Arg(a, 3), Arg(a, 4), out template);
                        Console.WriteLine("Found=" + found + " TemplateCode=" + template);
                        return found;
                    }
                case "template-apply":
                    return ApplyTemplate(a[0], a[1]);
                case "matrix":
                    {
                        // a[0] is the transaction id, and every remaining argument is passed on as
                        // a matrix code.
                        bool ok = new PaymentMatrixProcessor().ExecMatrix(a[0], a.Skip(1).ToArray());
                        Console.WriteLine("Processed=" + ok);
                        return ok;
                    }
                case "profile":
                    {
                        PaymentProfileInfo info;
                        // Only the exact word "company" selects company parameters. Any other
                        // word, not just "thp", falls through to the third-party parameters.
                        if (a[0] == "company") { var p = new CompanyProfileParams(); Assign(p, a.Skip(1)); info = PaymentProfileManager.Instance.GetCompanyProfileInfo(p); }
                        else { var p = new ThpProfileParams(); Assign(p, a.Skip(1)); info = PaymentProfileManager.Instance.GetThpProfileInfo(p); }
                        Print(info);
                        return info != null;
                    }
                case "setup":
                    return Setup(a[0]);
                case "add":
                    return Add(a[0], a.Skip(1).ToArray());
            }
            // This is reached only for a verb that matches no case.
            Console.WriteLine(Usage);
            return false;
        }

        /// <summary>
        /// Setup prints every row of one setup list, each through Print. An unknown list name
        /// prints the usage text and returns false.
        /// </summary>
        static bool Setup(string list)
        {
            IEnumerable<object> rows;
            switch (list)
            {
                case "suffixes": rows = CompanySuffixManager.Instance.GetAccessorForAllInstances(); break;
                case "functions": rows = CommercialFunctionManager.Instance.GetAccessorForAllInstances(); break;
                case "formats": rows = FormatManager.Instanse.GetAccessorForAllInstances(); break;
                case "invoice-types": rows = InvoiceTypeManager.Instance.GetAccessorForAllInstances(); break;
                case "rules": rows = ConstitutionRuleManager.Instance.GetAccessorForAllInstances(); break;
                default: Console.WriteLine(Usage); return false;
            }
            foreach (object row in rows) Print(row);
            return true;
        }

        /// <summary>A row of a list the jobs read, made through the list's manager.</summary>
        static bool Add(string list, string[] a)
        {
            // Most lists are added through their manager's Instance. The cash-transaction and
            // template lists instead build a fresh manager and load it with an empty filter first,
            // and cash-ledger calls Load on its singleton before the row is added.
            switch (list)
            {
                case "company": return Add(CompanyManager.Instance, a);
                case "branch": return Add(BranchManager.Instance, a);
                case "account": return Add(BankAccountManager.Instance, a);
                case "third-party": return Add(ThirdPartyManager.Instance, a);
                case "transaction-code": return Add(TransactionCodeManager.Instance, a);
                case "cash-transaction": { var m = new CashTransactionsManager(); m.Load(new CashTransactionFilter()); return Add(m, a); }
                case "cash-ledger": CashLedgerManager.Instance.Load(); return Add(CashLedgerManager.Instance, a);
                case "suffix": return Add(CompanySuffixManager.Instance, a);
                case "function": return Add(CommercialFunctionManager.Instance, a);
                case "invoice-type": return Add(InvoiceTypeManager.Instance, a);
                case "format": return Add(FormatManager.Instanse, a);
                case "option": return Add(ImportOptionsManager.Instance, a);
                case "archived-thp": return Add(OccasionalThirdPartyArchManager.Instance, a);
                case "link": return Add(TransferModelLinkManager.Instance, a);
                case "profile": return Add(PaymentProfileManager.Instance, a);
                case "domestic-template": { var m = new DomesticTreasuryTemplateManager(); m.Load(new DomesticTreasuryTemplateFilter()); return Add(m, a); }
                case "international-template": { var m = new InternationalTreasuryTemplateManager(); m.Load(new InternationalTreasuryTemplateFilter()); return Add(m, a); }
                case "matrix": return Add(PaymentMatrixManager.Instance, a);
            }
            Console.WriteLine(Usage);
            return false;
        }

        /// <summary>
        /// Validation runs only when the new row has a Validator, and it checks the row as AddNew.
        /// If the status is not OK, each error is printed and nothing is saved. Otherwise the row
        /// goes to the manager's dataset first, and then the manager writes its changes to the
        /// database.
        /// </summary>
        static bool Add<TE, TD, TK, TF, TA>(BaseEntityManagerReadOnly<TE, TD, TK, TF, TA> m, string[] a)
            where TE : BaseBaseEntity, new() where TD : DataSet, new() where TF : Raldevio.Universe.Core.DbInteraction.Filters.BaseFilter, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, TK, TF, TA>.Accessor, new()
        {
            TE row = m.GetNewInstance();
            Assign(row, a);
            if (row.Validator != null && row.Validator.Validate(row, EntityChangeType.AddNew) != EntityValidationStatus.OK)
            {
                foreach (string error in row.Errors) Console.WriteLine("Error " + error);
                return false;
            }
            m.SaveInstanceChangesToDataSet(row);
            m.SaveAllChangesToDB();
            Print(row);
            return true;
        }

        /// <summary>
        /// Any kind other than "domestic-treasury" takes the international branch. The filter loads
        /// only the template with the given code. The template then initialises a new transfer,
        /// which is printed but never saved, so this always returns true when nothing throws.
        /// </summary>
        static bool ApplyTemplate(string kind, string code)
        {
            IPaymentBaseEntity transfer;
            if (kind == "domestic-treasury")
            {
                var templates = new DomesticTreasuryTemplateManager();
                var filter = new DomesticTreasuryTemplateFilter();
                filter.AddExpression(filter.TemplateCodeFilter == code);
                templates.Load(filter);
                var t = new DomesticTreasuryTransferManager().GetNewInstance();
                templates.GetInstance(code, true).InitializeTransfer(t);
                transfer = t;
            }
            else
            {
                var templates = new InternationalTreasuryTemplateManager();
                var filter = new InternationalTreasuryTemplateFilter();
                filter.AddExpression(filter.TemplateCodeFilter == code);
                templates.Load(filter);
                var t = new InternationalTreasuryTransferManager().GetNewInstance();
                templates.GetInstance(code, true).InitializeTransfer(t);
                transfer = t;
            }
            Print(transfer);
            return true;
        }

        /// <summary>
        /// Each call builds a fresh manager for the kind. An unknown kind prints the usage text and
        /// returns false.
        /// </summary>
        static bool Transfers(string verb, string kind, string[] a)
        {
            switch (kind)
            {
                case "domestic": return Transfer(new DomesticTransferManager(), verb, a);
                case "international": return Transfer(new InternationalTransferManager(), verb, a);
                case "commercial": return Transfer(new CommercialTransferManager(), verb, a);
                case "domestic-treasury": return Transfer(new DomesticTreasuryTransferManager(), verb, a);
                case "international-treasury": return Transfer(new InternationalTreasuryTransferManager(), verb, a);
                case "order": return Transfer(new PaymentOrderManager(), verb, a);
            }
            Console.WriteLine(Usage);
            return false;
        }

        /// <summary>
        /// The id is parsed twice, once for the key filter and once for GetInstance. A non-numeric
        /// id therefore throws FormatException. Because of the filter, the manager loads only the
        /// row with that key.
        /// </summary>
        static TE Load<TE, TD, TF, TA>(PaymentEntityManager<TE, TD, TF, TA> m, string id)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            var filter = new TF();
            filter.AddExpression(filter.KeyFilter == int.Parse(id));
            m.Load(filter);
            return m.GetInstance(int.Parse(id), true);
        }

        /// <summary>One job on a transfer of one kind, through its manager.</summary>
        static bool Transfer<TE, TD, TF, TA>(PaymentEntityManager<TE, TD, TF, TA> m, string verb, string[] a)
            where TF : PaymentFilter, new() where TD : DataSet, new() where TE : BaseBaseEntityUdf, IBaseTransferEntity, new()
            where TA : BaseEntityManagerReadOnly<TE, TD, int, TF, TA>.Accessor, new()
        {
            // The create verb treats every argument as Prop=value and takes no id. Every other
            // verb takes the id first.
            TE transfer;
            switch (verb)
            {
                case "create":
                    transfer = m.GetNewInstance();
                    Assign(transfer, a);
                    m.SaveInstanceChangesToDataSet(transfer);
                    m.SaveAllChangesToDB();
                    break;
                case "save":
                    transfer = Load(m, a[0]);
                    Assign(transfer, a.Skip(1));
                    m.SaveInstanceChangesToDataSet(transfer);
                    m.SaveAllChangesToDB();
                    break;
                case "delete":
                    // The transfer is loaded first, so the manager already holds the row when
                    // DeleteInstance is called with the same parsed id. This case returns without
                    // printing the transfer.
                    transfer = Load(m, a[0]);
                    m.DeleteInstance(int.Parse(a[0]));
                    m.SaveAllChangesToDB();
                    Console.WriteLine("Deleted " + a[0]);
                    return true;
                case "find":
                    {
                        BaseEntity found;
                        // The lookup goes through the IBasePaymentEntityManager interface. Print
                        // shows "(none)" when nothing was found, and the verb succeeds only when
                        // the count is above zero.
                        int count = ((IBasePaymentEntityManager)m).GetEntityByReference(a[0], out found);
                        Console.WriteLine("Count=" + count);
                        Print(found);
                        return count > 0;
                    }
                case "validate":
                    {
                        transfer = Load(m, a[0]);
                        Assign(transfer, a.Skip(1));
                        var payment = (IPaymentBaseEntity)transfer;
                        // Properties changed by Assign here are checked but never saved. The
                        // format is 0 when SetupProfileInfo is null, and Name prints "(none)" for
                        // a factory that returns no validator.
                        int format = payment.SetupProfileInfo == null ? 0 : payment.SetupProfileInfo.FormatType;
                        Console.WriteLine("StatusValidator=" + Name(PaymentCustomValidatorFactory.Instanstance.CreateStatusValidator(payment.TransactionCategory)));
                        Console.WriteLine("FormatValidator=" + Name(PaymentCustomValidatorFactory.Instanstance.CreateFormatValidator(payment.TransactionCategory, format)));
                        EntityValidationStatus status = payment.IsValid();
                        Console.WriteLine("Status=" + status + " FormatValid=" + payment.IsFormatValid());
                        foreach (string error in transfer.Errors) Console.WriteLine("Error " + error);
                        foreach (string warning in transfer.WarningList) Console.WriteLine("Warning " + warning);
                        return status == EntityValidationStatus.OK;
                    }
                case "check-import":
                    {
                        transfer = Load(m, a[0]);
                        var warnings = new StringBuilder();
                        // IsSatisfiedBy is looked up by reflection, with exactly one StringBuilder
                        // parameter. If the entity's type has no such method, GetMethod returns
                        // null and the Invoke call throws, which gives exit code 3.
                        bool ok = (bool)transfer.GetType().GetMethod("IsSatisfiedBy", new[] { typeof(StringBuilder) }).Invoke(transfer, new object[] { warnings });
                        Console.WriteLine("Satisfied=" + ok);
                        Console.Write(warnings);
                        return ok;
                    }
                // The load verb arrives here.
                default:
                    transfer = Load(m, a[0]);
                    break;
            }
            // Only create, save and load reach this point. A commercial transfer also prints its
            // invoice total in invariant culture, so the decimal point is always '.'.
            Print(transfer);
            if (transfer is CommercialTransfer commercial)
            {
                Console.WriteLine("InvoicesTotal=" + commercial.GetInvoicesTotal().ToString(CultureInfo.InvariantCulture));
            }
            return true;
        }

        #region plain plumbing: arguments in, values out

        /// <summary>
        /// Arg returns null when the index is past the end.
        /// </summary>
        static string Arg(string[] a, int i) => a.Length > i ? a[i] : null;
        static string Name(object o) => o == null ? "(none)" : o.GetType().Name;

        /// <summary>
        /// The category name is matched case-insensitively. An unknown name throws
        /// ArgumentException.
        /// </summary>
        static TransactionCategories Category(string name) => (TransactionCategories)Enum.Parse(typeof(TransactionCategories), name, true);

        static IEnumerable<KeyValuePair<string, string>> Pairs(IEnumerable<string> a)
        {
            foreach (string s in a)
            {
                // Each argument is split at its first '=', so "A=b=c" gives key "A" and value
                // "b=c". "A=" gives an empty value. Both "=x" (index 0) and "abc" (index -1) are
                // skipped.
                int i = s.IndexOf('=');
                if (i > 0) yield return new KeyValuePair<string, string>(s.Substring(0, i), s.Substring(i + 1));
            }
        }

        /// <summary>Sets the properties named Prop=value (Prop.Sub=value for a part of a property).</summary>
        static void Assign(object target, IEnumerable<string> a)
        {
            // A dotted key walks through property getters. For example, "Address.City=X" reads
            // Address from the target and then sets City on that object. A null along the way
            // makes owner.GetType() throw. An unknown name throws ArgumentException naming the
            // whole key.
            foreach (var kv in Pairs(a))
            {
                object owner = target;
                string[] path = kv.Key.Split('.');
                PropertyInfo p = null;
                for (int i = 0; i < path.Length; i++)
                {
                    p = Property(owner.GetType(), path[i]) ?? throw new ArgumentException("no property " + kv.Key + " on " + owner.GetType().Name);
                    if (i < path.Length - 1) owner = p.GetValue(owner);
                }
                p.SetValue(owner, Convert(kv.Value, p.PropertyType));
            }
        }

        /// <summary>
        /// When a derived type hides an inherited property with new, GetProperties returns both
        /// properties under the same name. The one declared on t itself is preferred.
        /// GetProperty(name) would throw AmbiguousMatchException in that case.
        /// </summary>
        static PropertyInfo Property(Type t, string name) =>
            t.GetProperties(BindingFlags.Instance | BindingFlags.Public).Where(x => x.Name == name).OrderBy(x => x.DeclaringType == t ? 0 : 1).FirstOrDefault();

        static object Convert(string s, Type type)
        {
            // An empty string becomes null for every type except string. Enum names are matched
            // case-insensitively. A bool is true only for "1" or "true" in any case, so "yes"
            // gives false. Dates and everything else are parsed in invariant culture.
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            if (s.Length == 0 && t != typeof(string)) return null;
            if (t.IsEnum) return Enum.Parse(t, s, true);
            if (t == typeof(bool)) return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase);
            if (t == typeof(DateTime)) return DateTime.Parse(s, CultureInfo.InvariantCulture);
            return System.Convert.ChangeType(s, t, CultureInfo.InvariantCulture);
        }

        /// <summary>Prints the values of an object's properties of plain types, one level into the values that
        /// hold several (lines, addresses, profile info); of an entity, only the properties bound to its columns.</summary>
        static void Print(object o)
        {
            // A null value prints "(none)" and nothing more.
            Console.WriteLine(o == null ? "(none)" : "[" + o.GetType().Name + "]");
            if (o != null) PrintValues(o, "  ", true);
        }

        static void PrintValues(object o, string prefix, bool top)
        {
            // Non-public getters are included here, indexers are left out, and the properties are
            // sorted by name.
            var props = o.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
                .Where(x => x.GetIndexParameters().Length == 0 && x.GetMethod != null).OrderBy(x => x.Name).ToList();
            // If any property carries TableBindingAttribute, only those bound properties are
            // printed, public or not. Otherwise only public getters are printed. Below the top
            // level, any property whose name also exists on BaseEntity is skipped.
            props = props.Any(Bound) ? props.Where(Bound).ToList() : props.Where(x => x.GetMethod.IsPublic && (top || typeof(BaseEntity).GetProperty(x.Name) == null)).ToList();
            foreach (PropertyInfo p in props)
            {
                object v;
                // A getter that throws causes its property to be skipped, so one failing value
                // does not stop the listing.
                try { v = p.GetValue(o); } catch (Exception) { continue; }
                Type t = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                // Plain values are printed with invariant formatting, so a decimal 1234.5 prints
                // as "1234.5". Other values are expanded only from the top level, which keeps the
                // depth to two. Collections are never expanded, and strings count as plain because
                // they are tested first.
                if (t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime))
                    Console.WriteLine(prefix + p.Name + "=" + (v is IFormattable f ? f.ToString(null, CultureInfo.InvariantCulture) : v));
                else if (top && v != null && !(v is System.Collections.IEnumerable))
                    PrintValues(v, prefix + p.Name + ".", false);
            }
        }

        /// <summary>
        /// The true argument makes Bound also find the attribute on an inherited property
        /// declaration.
        /// </summary>
        static bool Bound(PropertyInfo p) => Attribute.IsDefined(p, typeof(TableBindingAttribute), true);

        #endregion
    }

    /// <summary>A netting transaction as the platform's netting module hands it in to be posted as a transfer.</summary>
    public class NettingTransaction : IPaymentTrnNettingExternalPostSource
    {
        /// <summary>
        /// Every property is a public auto-property, so Assign can set any of them by name from the
        /// from-netting arguments. TransactionDate is parsed in invariant culture.
        /// </summary>
        public string TransactionCode { get; set; }
        public string TransactionNumber { get; set; }
        public string PostedTransactionCode { get; set; }
        public string Reference { get; set; }
        public DateTime TransactionDate { get; set; }
        public string DebitAccountCode { get; set; }
        public string CreditAccountCode { get; set; }
        public string CurrencyCode { get; set; }
        public string Description { get; set; }
        public decimal TransactionAmount { get; set; }
        public decimal Rate { get; set; }
        public string Source { get; set; }
        public int DebitAccountId { get; set; }
        public int CreditAccountId { get; set; }
        public string Applicant { get; set; }
        public string THPPayeeCode { get; set; }
        public string THPAccountCurrency { get; set; }
    }
}
