/*
 * Polls a remote signing service for every mandate in MDTMASTER with STATUS 7 and a SIGNINFO
 * value, and records each result back on MDTMASTER. For each mandate it builds a PDF with
 * m_CreatePdf, loads that entity's signing settings from MDTESIGNELECT into one shared OpenTrust
 * object, and calls GetResult. It then writes status and action codes, storing the signed PDF
 * bytes when the status is approved. One ADODB connection and command serve every statement, so
 * command text and the single PDF parameter are cleared after each use. A failure on one mandate
 * is prepended to p_strWarning and the loop moves on, while failures outside the loop go through
 * the outer catch with code 61053.
 */
using System;
using System.IO;
using System.Text;
using ADODB;
using Microsoft.VisualBasic.CompilerServices;

namespace MANDATE
{
	public partial class ImplMDTE : BASE
	{
		/// <summary>
		/// Returns how many mandates finished their loop body without an exception, including those
		/// skipped because no PDF path came back. Warnings are prepended as "[Mandat:id] text$;$",
		/// so the newest entry comes first.
		/// </summary>
		public int ImplGetSignPdfBatch(ref string p_strWarning)
		{
			// One builder is reused for every statement and emptied after each use, so text from
			// one query never leaks into the next.
			StringBuilder l_strSQL = new StringBuilder("", 512);
			Connection cnDta = new ConnectionClass();
			ADODB.Command cmDta = new CommandClass();
			Recordset rsRdo = null;
			Array rsArray;
			int rsCount;

			// Locals
			string l_strPdfPath = "";
			string l_strPdfTempPath = "";
			BinaryReader l_bnrPdf = null;
			int l_iPdfLen, i;
			// A single OpenTrust instance serves every mandate, which is why its settings are
			// blanked at the end of each successful iteration.
			Sage.Eb.Mandate.Sign.OpenTrust o_OpenTrust = new Sage.Eb.Mandate.Sign.OpenTrust();
			string l_strStatus = "";
			string l_strStatusDesc = "";
			string l_strSTATUSCSIG = "";
			int l_iExpirationSignChoice = 0;
			int l_iRefusalSignChoice = 0;
			int l_iErrorSignChoice = 0;
			string l_strSIGNELECTWHERE = "";
			string l_strTODAY = "";
			int l_iActive = 0;

			try
			{

				// The cursor location is set before Open so that recordsets opened on this
				// connection use a client-side cursor.
				InitCommand(ref cmDta, true);
				cnDta.CursorLocation = CursorLocationEnum.adUseClient;
				cnDta.Open(Dsn_Fi);
				InitConnection(ref cnDta);

				cmDta.ActiveConnection = cnDta;

				// The check uses the Entity_Name current at entry; the loop later overwrites
				// Entity_Name with each row's VPNAME, so after this call it holds the last
				// processed entity.
				if (!this.IsMdtAccess(base.Entity_Name, ref cmDta, "MASTERMDTE"))
					RaiseComException("IDS_MDTEMASTER_ACCESS_ERROR");




				p_strWarning = "";
				i = 0;
				// GetValue below reads these columns by position: 0 IDMANDAT, 1 VPNAME, 2
				// SIGNINFO, 3 IDICS.
				l_strSQL.Append( "SELECT IDMANDAT,VPNAME,SIGNINFO,IDICS " );
				l_strSQL.Append( "FROM MDTMASTER " );
				l_strSQL.Append( "WHERE MDTMASTER.SIGNINFO IS NOT NULL AND MDTMASTER.STATUS=7" );
				cmDta.CommandText = l_strSQL.ToString();
				l_strSQL.Remove(0, l_strSQL.Length);

				rsRdo = cmDta.Execute(out _, Type.Missing, (int)ADODB.CommandTypeEnum.adCmdUnspecified);

				if (!(rsRdo.EOF))
				{

					// GetRows returns a [column, row] array, so dimension 1 is the row count. The
					// recordset is closed at once, freeing the shared command for the queries
					// inside the loop.
					rsArray = (Array)rsRdo.GetRows(-1);
					rsRdo.Close();
					rsRdo = null;



					for (rsCount = 0; rsCount <= rsArray.GetLength(1) - 1; ++rsCount)
					{
						// The per-mandate try lets one failing mandate be reported without
						// stopping the others.
						try
						{
							Entity_Name = rsArray.GetValue(1, rsCount).ToString();
							l_strSTATUSCSIG = rsArray.GetValue(2, rsCount).ToString();
							// m_CreatePdf fills both paths by reference; an empty PDF path skips
							// the service call, but the mandate is still counted.
							this.m_CreatePdf(ref l_strPdfPath, ref l_strPdfTempPath, rsArray.GetValue(0, rsCount).ToString(), ref cmDta);
							if (!string.IsNullOrEmpty(l_strPdfPath))
							{
								l_strSQL.Append( "SELECT IDICS, WORKSPACE, APPID, SERVERID, SPARID, APPURLROOT, PSMCONNURL, CERTAUTHFILE, CERTAUTHPWD, CERTSIGNFILE, CERTSIGNPWD, MDTEREFUSSIGNCHOICE, MDTEEXPSIGNCHOICE, MDTEERRSIGNCHOICE, SIGNELECTWHERE, ACTIVESIGN FROM MDTESIGNELECT " );
								// Rows for this entity's IDICS or generic rows with a NULL IDICS
								// both match, but only the first is read. The ORDER BY therefore
								// picks between them, and where NULL sorts depends on the database
								// backend.
								l_strSQL.Append(" WHERE VPNAME = '" + Entity_Name.Replace("'", "''") + "' AND (IDICS = " + rsArray.GetValue(3, rsCount).ToString() + " OR IDICS IS NULL) ORDER BY IDICS ASC");
								cmDta.CommandText = l_strSQL.ToString();
								l_strSQL.Remove(0, l_strSQL.Length);

								rsRdo = cmDta.Execute(out _, Type.Missing, (int)ADODB.CommandTypeEnum.adCmdUnspecified);

								// With no settings row, the values below keep whatever they held
								// before, and GetResult is still called.
								if (!(rsRdo.EOF))
								{
									l_iRefusalSignChoice = Conversions.ToInteger(rsRdo.Fields["MDTEREFUSSIGNCHOICE"].Value);
									l_iExpirationSignChoice = Conversions.ToInteger(rsRdo.Fields["MDTEEXPSIGNCHOICE"].Value);
									l_iErrorSignChoice = Conversions.ToInteger(rsRdo.Fields["MDTEERRSIGNCHOICE"].Value);
									l_strSIGNELECTWHERE = rsRdo.Fields["SIGNELECTWHERE"].Value.ToString();
									// Any non-null ACTIVESIGN counts as active, whatever its
									// value.
									l_iActive = rsRdo.Fields["ACTIVESIGN"].Value == DBNull.Value ? 0 : 1;


									// Builds a today-without-time expression for DATE_SIGN. The
									// SQL Server form casts the datetime to float and floors away
									// the fractional day.
									switch (this.Dsn_FiType)
									{
										case 2:  //ORACLE
											l_strTODAY = " trunc(sysdate) ";
											break;
										case 3:  //POSTGRESQL
											l_strTODAY = " CURRENT_DATE ";
											break;
										default:  //SQLSERVER
											l_strTODAY = " CAST(FLOOR(CAST( getdate() AS float)) AS datetime) ";
											break;
									}
									// A generic row reads certificates from
									// Install_Path\MdteCertif\. A row tied to a specific IDICS
									// adds a subfolder, for example Install_Path "C:\App", IDICS 5
									// and file "a.p12" give "C:\App\MdteCertif\5\a.p12".
									if (rsRdo.Fields["IDICS"].Value == DBNull.Value)
									{
										o_OpenTrust.P12_AUTHENT_PATH = (this.Install_Path.EndsWith(@"\") ? this.Install_Path : this.Install_Path + @"\") + "MdteCertif\\" + rsRdo.Fields["CERTAUTHFILE"].Value.ToString();
										o_OpenTrust.P12_SIGN_PATH = (this.Install_Path.EndsWith(@"\") ? this.Install_Path : this.Install_Path + @"\") + "MdteCertif\\" + rsRdo.Fields["CERTSIGNFILE"].Value.ToString();
									}
									else
									{
										o_OpenTrust.P12_AUTHENT_PATH = (this.Install_Path.EndsWith(@"\") ? this.Install_Path : this.Install_Path + @"\") + "MdteCertif\\" + rsRdo.Fields["IDICS"].Value.ToString() + "\\" + rsRdo.Fields["CERTAUTHFILE"].Value.ToString();
										o_OpenTrust.P12_SIGN_PATH = (this.Install_Path.EndsWith(@"\") ? this.Install_Path : this.Install_Path + @"\") + "MdteCertif\\" + rsRdo.Fields["IDICS"].Value.ToString() + "\\" + rsRdo.Fields["CERTSIGNFILE"].Value.ToString();
									}
									o_OpenTrust.P12_AUTHENT_PWD = rsRdo.Fields["CERTAUTHPWD"].Value.ToString();
									o_OpenTrust.P12_SIGN_PWD = rsRdo.Fields["CERTSIGNPWD"].Value.ToString();
									o_OpenTrust.APPROVAL_URL_ROOT = rsRdo.Fields["APPURLROOT"].Value.ToString();
									o_OpenTrust.PSM_CONNECTOR_URL = rsRdo.Fields["PSMCONNURL"].Value.ToString();
									o_OpenTrust.WORKSPACE = rsRdo.Fields["WORKSPACE"].Value.ToString();
									o_OpenTrust.APPID = rsRdo.Fields["APPID"].Value.ToString();
									o_OpenTrust.SERVID = rsRdo.Fields["SERVERID"].Value.ToString();
									// An empty or NULL SPARID is passed as null rather than as an
									// empty string.
									o_OpenTrust.SPAREID = rsRdo.Fields["SPARID"].Value == DBNull.Value || string.IsNullOrEmpty(rsRdo.Fields["SPARID"].Value.ToString()) ? null : rsRdo.Fields["SPARID"].Value.ToString();
								}
								rsRdo.Close();
								rsRdo = null;


								// Only the text after the last ';' of SIGNINFO is passed;
								// "a;b;XYZ" gives "XYZ", and with no ';' LastIndexOf returns -1,
								// so the whole string is used.
								o_OpenTrust.GetResult(l_strPdfPath, l_strSTATUSCSIG.Substring(l_strSTATUSCSIG.LastIndexOf(";") + 1), ref l_strStatus, ref l_strStatusDesc);

								// APPROVED or CLOSED sets status 8 and action 10 and stores the
								// PDF. An empty file leaves the mandate at status 7, so it is
								// polled again.
								if (string.Compare(l_strStatus, "APPROVED") == 0 || string.Compare(l_strStatus, "CLOSED") == 0)
								{

									l_bnrPdf = new BinaryReader(File.Open(l_strPdfPath, FileMode.Open));
									l_iPdfLen = (int)l_bnrPdf.BaseStream.Length;
									if (l_iPdfLen > 0)
									{
										l_strSQL.Append("UPDATE MDTMASTER SET PDF = ? , ID_LAST_ACTION = 10, STATUS = 8, DATE_SIGN = " + l_strTODAY + " , DATE_SIGN_WHERE = N'" + l_strSIGNELECTWHERE.Replace("'", "''") + "' WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());
										cmDta.CommandText = l_strSQL.ToString();

										// The bytes bind to the single "?" placeholder. The
										// parameter is deleted right after execution, because
										// later statements on the same command have no
										// placeholder.
										cmDta.Parameters.Append(cmDta.CreateParameter("PDF", DataTypeEnum.adBinary, ParameterDirectionEnum.adParamInput, l_iPdfLen, l_bnrPdf.ReadBytes(l_iPdfLen)));

										cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);
										l_strSQL.Remove(0, l_strSQL.Length);
										cmDta.Parameters.Delete("PDF");

										// For active signing, a second update moves the mandate
										// straight on to status 1 and action 4.
										if (l_iActive == 1)
										{
											l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 4, STATUS = 1 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

											cmDta.CommandText = l_strSQL.ToString();
											l_strSQL.Remove(0, l_strSQL.Length);

											cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);
										}
									}
									// The reader must be closed before File.Delete below, or the
									// open stream would block the delete.
									l_bnrPdf.Close();
									l_bnrPdf = null;
								}
								else if (string.Compare(l_strStatus, "EXPIRED") == 0)
								{
									// When the expiration, refusal or error choice equals 2, each
									// of these branches follows its update with a second one that
									// resets the mandate to status 2 and action 3.
									l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 24, STATUS = 10 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

									cmDta.CommandText = l_strSQL.ToString();
									l_strSQL.Remove(0, l_strSQL.Length);

									cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);

									if (l_iExpirationSignChoice == 2)
									{
										l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 3, STATUS = 2 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

										cmDta.CommandText = l_strSQL.ToString();
										l_strSQL.Remove(0, l_strSQL.Length);

										cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);
									}
								}
								else if (string.Compare(l_strStatus, "REFUSED") == 0)
								{
									l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 23, STATUS = 9 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

									cmDta.CommandText = l_strSQL.ToString();
									l_strSQL.Remove(0, l_strSQL.Length);

									cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);

									if (l_iRefusalSignChoice == 2)
									{
										l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 3, STATUS = 2 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

										cmDta.CommandText = l_strSQL.ToString();
										l_strSQL.Remove(0, l_strSQL.Length);

										cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);
									}
								}
								else if (string.Compare(l_strStatus, "INVALID") == 0 || string.Compare(l_strStatus, "FAILED") == 0 || string.Compare(l_strStatus, "CANCELLED") == 0 || string.Compare(l_strStatus, "LOCKED") == 0)
								{
									l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 25, STATUS = 11 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

									cmDta.CommandText = l_strSQL.ToString();
									l_strSQL.Remove(0, l_strSQL.Length);

									cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);

									if (l_iErrorSignChoice == 2)
									{
										l_strSQL.Append("UPDATE MDTMASTER SET ID_LAST_ACTION = 3, STATUS = 2 WHERE IDMANDAT = " + rsArray.GetValue(0, rsCount).ToString());

										cmDta.CommandText = l_strSQL.ToString();
										l_strSQL.Remove(0, l_strSQL.Length);

										cmDta.Execute(out _, Type.Missing, (int)ADODB.ExecuteOptionEnum.adExecuteNoRecords);
									}
								}
								else if (string.Compare(l_strStatus, "APPROVING") != 0 && string.Compare(l_strStatus, "INITIALIZED") != 0 && string.Compare(l_strStatus, "PREPARED") != 0) {
									p_strWarning = "[Mandat:" + rsArray.GetValue(0, rsCount).ToString() + "] STATUS OF SIGNING IS UNKNOWN$;$" + p_strWarning;
								}

								// The generated PDF is removed whatever the status was, including
								// pending ones.
								File.Delete(l_strPdfPath);
							}
							if (!string.IsNullOrEmpty(l_strPdfTempPath)) {
								File.Delete(l_strPdfTempPath);
							}

							// Blanking the settings keeps a mandate whose entity has no settings
							// row from reusing the previous entity's certificates and URLs.
							o_OpenTrust.P12_AUTHENT_PATH = "";
							o_OpenTrust.P12_AUTHENT_PWD = "";
							o_OpenTrust.P12_SIGN_PATH = "";
							o_OpenTrust.P12_SIGN_PWD = "";
							o_OpenTrust.APPROVAL_URL_ROOT = "";
							o_OpenTrust.PSM_CONNECTOR_URL = "";
							o_OpenTrust.WORKSPACE = "";
							o_OpenTrust.APPID = "";
							o_OpenTrust.SERVID = "";
							o_OpenTrust.SPAREID = "";

							l_iRefusalSignChoice = 0;
							l_iExpirationSignChoice = 0;
							l_iErrorSignChoice = 0;

							// Only reached when the body completed, so failed mandates are not
							// counted.
							i++;
						}
						catch (Exception ex)
						{

							// Releases the reader first, so the PDF file can be deleted while it
							// is open.
							if (!(l_bnrPdf == null))
							{
								l_bnrPdf.Close();
								l_bnrPdf = null;
							}
							if (File.Exists(l_strPdfPath))
							{
								File.Delete(l_strPdfPath);
							}
							p_strWarning = "[Mandat:" + rsArray.GetValue(0, rsCount).ToString() + "] " + ex.Message + "$;$" + p_strWarning;
						}
					}


				}
				else
				{
					rsRdo.Close();
					rsRdo = null;
				}


				cmDta = null;
				cnDta.Close();
				cnDta = null;


				return i;
			}
			catch (Exception e)
			{

				// Releases the recordset, command and connection before the error is raised again.
				this.FreeDbContext(ref rsRdo, ref cmDta, ref cnDta, 0);


				// WriteStackTrace is instance state, so only the first error raised through this
				// path includes the stack trace, wrapped in an HTML comment, and later ones carry
				// the message alone.
				if (!WriteStackTrace)
				{
					WriteStackTrace = true;
					this.RaiseComException("[61053]" + e.Message + "<!--" + e.StackTrace + "-->");
				}
				else
					this.RaiseComException("[61053]" + e.Message);

			}
			finally
			{
				l_strSQL = null;
				l_strPdfPath = null;
				l_strPdfTempPath = null;
				l_bnrPdf = null;
				o_OpenTrust = null;
				l_strStatus = null;
				l_strStatusDesc = null;
				l_strSTATUSCSIG = null;
			}


			// Reached only if the outer catch returns without throwing.
			return 0;
		}
	}
}
