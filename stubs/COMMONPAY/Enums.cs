// Stand-in for enums of the maker's libraries that 001_PAYMENT names but no file declares. Each
// sits in the namespace its caller imports; the numbers agree with the values the code compares
// Dsn_FiType with (1 SQL Server, 2 Oracle, 3 the third engine: DB2 in the old code, MySQL/MariaDB here).

namespace COMMONPAY
{
    /// <summary>Database server type of Dsn_FiType (ImplEXP.MdteConstraint.vb).</summary>
    public enum DsnFiType : short { SqlServer = 1, Oracle = 2, DB2 = 3 }
}

namespace Sage.Eb.Sync.Data
{
    /// <summary>Database server type of Dsn_FiType (ImplAPRUN.MigrData.vb).</summary>
    public enum DATABASE_TYPE : short { ORACLE = 2 }

    /// <summary>Database server type of Dsn_FiType (ImplAPRUN.UpgradeData.vb).</summary>
    public enum ServerType : short { SERVER_ORACLE = 2 }
}

namespace CONSTANTES
{
    /// <summary>Database server type of Dsn_FiType (ImplORDERPAY.InsertBenefFact.vb).</summary>
    public enum enumFIType : short { ORA = 2 }

    /// <summary>Transaction type (VIR_TYPE) of a batch; a Short in the database (ImplORDERPAY.InsertBenefFact.vb).</summary>
    public enum enumVIRTYPE : short { }
}

namespace CommonTools
{
    /// <summary>Transaction marker handed to FreeDbContext by the import (ImplIMP.CtrlBenef.vb).</summary>
    public enum BaseCnx { impBdd = 1 }
}
