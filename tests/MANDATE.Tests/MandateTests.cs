// The signature batch reached as the host does: MANDATE.MDTE created by ProgId, set up through BASE's
// settings, called late-bound. Mandates, signing settings and access rights (made by other parts) are
// written with plain SQL; the signature server's answers are files in the OPENTRUST_STORE folder.
using System;
using System.IO;
using Microsoft.VisualBasic;
using Xunit;

/// <summary>
/// Each test builds its own entity and mandates, so tests can share the payment database, but the
/// batch and Waiting still see the rows of every entity in it.
/// </summary>
public class MandateTests
{
	/// <summary>
	/// Connection string for the payment database: MARIADB_PORT picks the port, 3307 when unset.
	/// The same string is given to the batch as Dsn_Fi, so the test and the batch read the same
	/// rows.
	/// </summary>
	static readonly string Cs = "Server=127.0.0.1;Port=" + (Environment.GetEnvironmentVariable("MARIADB_PORT") ?? "3307") + ";User ID=pay;Password=pay;Database=payment";
	/// <summary>
	/// Folder of answer files: NewMandate writes into it and RunBatch publishes it as
	/// OPENTRUST_STORE.
	/// </summary>
	static readonly string Store = Path.Combine(Path.GetTempPath(), "opentrust-store");

	/// <summary>
	/// Random keys for the PRF and MDTMASTER rows, so an insert needs no lookup of the next free
	/// id.
	/// </summary>
	static readonly Random Ids = new Random();

	static object Sql(string sql)
	{
		var cnx = new ADODB.Connection();
		cnx.Open(Cs);
		try
		{
			var rs = cnx.Execute(sql, out _);
			// Returns the first column of the first row, or null when the statement leaves no open
			// recordset (state 1 is open, and an INSERT or UPDATE has none) or no rows. The
			// finally block closes the connection even when Execute throws.
			return rs.State == 1 && !rs.EOF ? rs.Fields[0].Value : null;
		}
		finally { cnx.Close(); }
	}

	// An entity with MASTERMDTE access and its signing settings (for every IDICS).
	static string NewEntity(string activeSign = "NULL", bool access = true)
	{
		// The name is M plus seven hex digits of a new GUID, so each call makes a separate entity
		// with its own settings row.
		string entity = "M" + Guid.NewGuid().ToString("N").Substring(0, 7);
		int idPrf = Ids.Next(1, int.MaxValue);
		Sql($"INSERT INTO PRF (IDPRF,VPNAME,PROFIL) VALUES ({idPrf},'{entity}','Mandates')");
		// Without this MASTERMDTE right the batch refuses the entity, which
		// AnEntityWithoutMandateAccessIsRefused relies on.
		if (access) Sql($"INSERT INTO PRF_FN (IDPRF,FNNAME) VALUES ({idPrf},'MASTERMDTE')");
		// activeSign is pasted in as SQL, so the default NULL and "1" are literals. SIGNELECTWHERE
		// 'Paris' is the place that Row later reads back.
		Sql("INSERT INTO MDTESIGNELECT (VPNAME,IDICS,WORKSPACE,APPID,SERVERID,SPARID,APPURLROOT,PSMCONNURL,CERTAUTHFILE,CERTAUTHPWD,CERTSIGNFILE,CERTSIGNPWD," +
			$"MDTEREFUSSIGNCHOICE,MDTEEXPSIGNCHOICE,MDTEERRSIGNCHOICE,SIGNELECTWHERE,ACTIVESIGN) VALUES ('{entity}',NULL,'ws','app','srv','','https://sign.invalid/','https://psm.invalid/'," +
			$"'auth.p12','a','sign.p12','s',2,0,0,'Paris',{activeSign})");
		return entity;
	}

	// A mandate waiting for signature whose transaction the server answers with answer.
	static string NewMandate(string entity, string answer)
	{
		string transaction = Guid.NewGuid().ToString("N");
		Directory.CreateDirectory(Store);
		// The file is named after the transaction and holds the answer on its first line and its
		// lower-case form on the second.
		File.WriteAllText(Path.Combine(Store, transaction), answer + "\n" + answer.ToLowerInvariant());
		string id = Ids.Next(1, int.MaxValue).ToString();
		// Status 7 with SIGNINFO set is what Waiting counts. SIGNINFO joins the entity's WORKSPACE
		// 'ws' and APPID 'app' to the transaction whose answer file was just written.
		Sql($"INSERT INTO MDTMASTER (IDMANDAT,VPNAME,REFERENCE,IDICS,PAYE,PAYEUR,STATUS,SIGNINFO) VALUES ({id},'{entity}','RUM-{transaction.Substring(0, 8)}',1,'Creditor','Debtor',7,'ws;app;{transaction}')");
		return id;
	}

	static int RunBatch(string entity, ref string warning)
	{
		// This is set in this process's environment before the COM object is created and run, so
		// the batch looks for answers in Store.
		Environment.SetEnvironmentVariable("OPENTRUST_STORE", Store);
		dynamic mdte = Interaction.CreateObject("MANDATE.MDTE");
		mdte.Entity_Name = entity;
		mdte.Dsn_Fi = Cs;
		mdte.Dsn_FiType = (short)3;
		mdte.Install_Path = Path.GetTempPath();
		return mdte.ImplGetSignPdfBatch(ref warning);
	}

	/// <summary>
	/// Reads one row as STATUS/ID_LAST_ACTION/first four PDF bytes/1 if signed today/signing place,
	/// with NULLs left empty. An approved mandate gives, for example, 8/10/%PDF/1/Paris.
	/// </summary>
	static string Row(string id) => Sql($"SELECT CAST(CONCAT(STATUS,'/',IFNULL(ID_LAST_ACTION,''),'/',IFNULL(LEFT(PDF,4),''),'/',IFNULL(DATE_SIGN=CURRENT_DATE,''),'/',IFNULL(DATE_SIGN_WHERE,'')) AS CHAR) FROM MDTMASTER WHERE IDMANDAT={id}").ToString();

	/// <summary>
	/// Counts the waiting mandates of every entity, not only those of the entity passed to
	/// RunBatch.
	/// </summary>
	static int Waiting() => Convert.ToInt32(Sql("SELECT COUNT(*) FROM MDTMASTER WHERE SIGNINFO IS NOT NULL AND STATUS=7"));

	[Fact]
	public void ApprovedMandatesStoreTheirPdfAndGoOnTo1WhenActiveSigningIsSet()
	{
		string plain = NewMandate(NewEntity(), "APPROVED"), active = NewMandate(NewEntity("1"), "APPROVED");
		string entity = NewEntity(), warning = "";
		// Waiting() is evaluated before RunBatch, so the batch must report one per mandate waiting
		// beforehand, including those of the two other entities, even though it runs for a third
		// entity with none.
		Assert.Equal(Waiting(), RunBatch(entity, ref warning));
		Assert.Equal("", warning);
		// With ACTIVESIGN NULL the mandate ends at status 8, action 10. With ACTIVESIGN 1 it goes
		// to status 1, action 4. Both keep a PDF, today's date and Paris.
		Assert.Equal("8/10/%PDF/1/Paris", Row(plain));
		Assert.Equal("1/4/%PDF/1/Paris", Row(active));
	}

	[Fact]
	public void RefusedExpiredAndStillSigningMandatesTakeTheirStatus()
	{
		string entity = NewEntity(), warning = "";
		string refused = NewMandate(entity, "REFUSED"), expired = NewMandate(entity, "EXPIRED"), signing = NewMandate(entity, "APPROVING");
		Assert.Equal(Waiting(), RunBatch(entity, ref warning));
		Assert.Equal("", warning);
		// Refused and expired mandates get a status and an action but no PDF, date or place. An
		// APPROVING answer leaves the mandate untouched at status 7.
		Assert.Equal("2/3///", Row(refused));
		Assert.Equal("10/24///", Row(expired));
		Assert.Equal("7////", Row(signing));
		// Moves the still-waiting mandate out of status 7 so that it does not count in later
		// Waiting calls.
		Sql($"UPDATE MDTMASTER SET STATUS=0 WHERE IDMANDAT={signing}");
	}

	[Fact]
	public void AnEntityWithoutMandateAccessIsRefused()
	{
		string warning = "";
		var ex = Assert.ThrowsAny<Exception>(() => RunBatch(NewEntity(access: false), ref warning));
		// The message carries the numbered resource code of the access check.
		Assert.Contains("[61053]IDS_MDTEMASTER_ACCESS_ERROR", ex.Message);
	}
}
