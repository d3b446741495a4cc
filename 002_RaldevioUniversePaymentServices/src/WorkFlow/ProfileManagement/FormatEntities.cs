/*
 * Describes named formats: a base class holds a name, the XSCName value and an integer code, and
 * two subclasses tag that record with enums. Regim adds a RegimsEnum, and Protocol adds a
 * ProtocolsEnum plus a ProtocolSetsEnum. Each subclass passes the three shared values straight to
 * the base constructor. The shared values can be changed later through setters, while the enum
 * tags are fixed at construction.
 */
#region Using directives

using System.Diagnostics;

#endregion

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public class FormatEntity
    {
        #region Fields

        private string _Name;
        private string _XSCName;
        private int _Code;

        #endregion

        #region Constructor

        /// <summary>
        /// The DebuggerNonUserCode attribute makes the debugger treat this member as non-user code,
        /// so under Just My Code stepping passes over it.
        /// </summary>
        [DebuggerNonUserCode]
        public FormatEntity(string name, string XSCName, int code)
        {
            this._Name = name;
            this._XSCName = XSCName;
            this._Code = code;
        }

        #endregion

        #region Properties

        [DebuggerNonUserCode]
        public string Name
        {
            get { return this._Name; }
            set { this._Name = value; }
        }

        [DebuggerNonUserCode]
        public string XSCName
        {
            get { return this._XSCName; }
            set { this._XSCName = value; }
        }

        [DebuggerNonUserCode]
        public int Code
        {
            get { return this._Code; }
            set { this._Code = value; }
        }

        #endregion

    }

    public class Regim : FormatEntity
    {
        #region Fields

        private RegimsEnum _regim;

        #endregion

        #region Constructor

        public Regim(RegimsEnum regim, string name, string XSCName, int code)
            : base(name, XSCName, code)
        {
            // No setter is exposed for the regim, so it keeps the value given here.
            this._regim = regim;
        }

        #endregion

        #region Properties

        public RegimsEnum RegimType
        {
            get { return this._regim; }
        }

        #endregion

    }

    public class Protocol : FormatEntity
    {
        #region Fields

        private ProtocolSetsEnum _protocolSet;
        private ProtocolsEnum _protocolType;

        #endregion

        #region Constructor

        /// <summary>
        /// The protocol type comes before the protocol set here, and since the two enums are
        /// distinct types, swapped arguments fail to compile.
        /// </summary>
        public Protocol(ProtocolsEnum protocolType, ProtocolSetsEnum protocolSet, string name, string XSCName, int code)
            : base(name, XSCName, code)
        {
            this._protocolSet = protocolSet;
            this._protocolType = protocolType;
        }

        #endregion

        #region Properties

        public ProtocolsEnum ProtocolType
        {
            get { return this._protocolType; }
        }

        public ProtocolSetsEnum ProtocolSet
        {
            get { return this._protocolSet; }
        }

        #endregion

    }
}
