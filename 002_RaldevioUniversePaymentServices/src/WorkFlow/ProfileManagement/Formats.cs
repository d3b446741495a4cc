#region Using directives

using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Raldevio.Universe.Setup.Services.CashFlowModel;

#endregion

[assembly: InternalsVisibleTo("Universe.Tests")]

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    /// <summary>
    /// A bank file format of a transaction category, with the regims it offers (FillRegims adds them).
    /// </summary>
    public class Format : FormatEntity
    {
        #region Fields

        private readonly FormatsEnum _format;
        private readonly TransactionCategories _category;
        private readonly VB6FormatsEnum _vb6Format;
        private readonly List<Regim> _regims = new List<Regim>();

        #endregion

        #region Constructor

        public Format(FormatsEnum format, string name, string XSCName, int code, TransactionCategories category, VB6FormatsEnum vb6Format)
            : base(name, XSCName, code)
        {
            this._format = format;
            this._category = category;
            this._vb6Format = vb6Format;
        }

        #endregion

        #region Properties

        public FormatsEnum FormatType
        {
            get { return this._format; }
        }

        public TransactionCategories Category
        {
            get { return this._category; }
        }

        public VB6FormatsEnum VB6Format
        {
            get { return this._vb6Format; }
        }

        public IList<Regim> Regims
        {
            get { return this._regims.AsReadOnly(); }
        }

        #endregion

        #region Methods

        public Regim AddRegim(RegimsEnum regim, string name, string XSCName, int code)
        {
            Regim result = new Regim(regim, name, XSCName, code);
            this._regims.Add(result);
            return result;
        }

        #endregion
    }

    /// <summary>
    /// The formats registered for one transaction category, in the order they were added.
    /// </summary>
    public class Formats : List<Format>
    {
        public Format AddFormat(FormatsEnum format, string name, string XSCName, int code, TransactionCategories category, VB6FormatsEnum vb6Format)
        {
            Format result = new Format(format, name, XSCName, code, category, vb6Format);
            this.Add(result);
            return result;
        }

        /// <summary>The format with the given numeric code, or null.</summary>
        public Format GetFormat(int code)
        {
            return this.FirstOrDefault(f => f.Code == code);
        }
    }

    /// <summary>
    /// The catalog of formats per transaction category.
    /// </summary>
    public class TransactionFormats
    {
        private readonly Dictionary<TransactionCategories, Formats> _formats = new Dictionary<TransactionCategories, Formats>();

        /// <summary>Registers formats under a category; a second call for the same category adds to it.</summary>
        public void AddFormats(Formats formats, TransactionCategories category)
        {
            Formats existing;
            if (!this._formats.TryGetValue(category, out existing))
            {
                existing = new Formats();
                this._formats.Add(category, existing);
            }
            existing.AddRange(formats);
        }

        /// <summary>The formats registered for a category (empty when none are).</summary>
        public Formats GetFormats(TransactionCategories category)
        {
            Formats result;
            return this._formats.TryGetValue(category, out result) ? result : new Formats();
        }

        /// <summary>The format of a category with the given format type and numeric code, or null.</summary>
        public Format GetFormat(TransactionCategories category, FormatsEnum format, int code)
        {
            return GetFormats(category).FirstOrDefault(f => f.FormatType == format && f.Code == code);
        }
    }
}
