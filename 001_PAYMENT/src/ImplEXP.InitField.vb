Option Strict Off
Option Explicit On

Imports Sage.EB.SYNC.DATA
Imports System
Imports ADODB
Imports System.Collections
Imports COMMONPAY
Partial Public Class ImplEXP
    Inherits BASE

#Region "FUNCTIONS"
    ''' <summary>
    ''' Fills p_objField with field key → SQL select expression for the record kind in
    ''' p_strTransType. Keys are reused across kinds with different columns (key "9" is
    ''' BENEF.ID_NATIONAL for type "6" but ENT_PAYEUR.ID_ENTREPRISE for other transfer types), so a
    ''' key means something only together with the type. Hashtable.Add throws on a key already
    ''' present, so the table must not already hold any key the chosen branch adds, and calling
    ''' twice on one table fails at the first repeated key. Hashtable enumeration order is unrelated
    ''' to the order of the Add calls here.
    ''' </summary>
    Private Sub m_InitField(ByRef p_objField As Hashtable, ByVal p_strTransType As String)
        ' The table is taken ByRef but never reassigned, so only its contents change and the
        ' caller keeps the same object. Keys are strings, so a lookup with the Integer 9 won't
        ' find the entry stored under "9". A Nothing table makes the first Add throw, and the
        ' Catch turns that into a [9003] error. Entries added before a failure stay in the table,
        ' so after an exception it holds a partial list. Each type code appears in exactly one
        ' test of the chain below, so reordering the tests doesn't change which list a type gets.
        Try
            ' String.Compare with a null type returns non-zero rather than throwing, so null,
            ' empty and unknown type codes fail every test and land in the transfer branch at the
            ' end. The compare is case-sensitive, which for these digit codes acts as plain
            ' equality.
            If String.Compare(p_strTransType, "3000") = 0 OrElse String.Compare(p_strTransType, "3001") = 0 OrElse _
                    String.Compare(p_strTransType, "3002") = 0 OrElse String.Compare(p_strTransType, "-4") = 0 OrElse _
                    String.Compare(p_strTransType, "-3") = 0 Then
                ' "3000" and "-4" share the ICS columns 902–907; they differ only in what key 901
                ' holds, and "-4" also gets 908.
                If String.Compare(p_strTransType, "3000") = 0 OrElse String.Compare(p_strTransType, "-4") = 0 Then
                    ' The outer test has already narrowed the type to "3000" or "-4", so only "-4"
                    ' reaches the Else arm below.
                    If String.Compare(p_strTransType, "3000") = 0 Then
                        ' For "3000" key 901 reads the entity name from ENTITE, so a query built
                        ' from this list has to reach ENTITE under that exact name. For "-4" the
                        ' same key reads ICS.CREAN, and ENTITE is not referenced in this block.
                        p_objField.Add("901", "ENTITE.NOM")
                    Else
                        ' ICS.CREAN and ICS.ICSLOGO appear in this block only for "-4". A "3000"
                        ' list holds neither, so a lookup of key 908 on it finds nothing.
                        p_objField.Add("901", "ICS.CREAN")
                        p_objField.Add("908", "ICS.ICSLOGO")
                    End If
                    ' Here the ICS parts are selected as raw columns, one key each. "3001" and
                    ' "3002" instead join COUNTRY, KEYCTRL, CODE and IDCREAN into the single
                    ' CREAN_ICS value.
                    p_objField.Add("902", "ICS.COUNTRY")
                    p_objField.Add("903", "ICS.KEYCTRL")
                    p_objField.Add("904", "ICS.CODE")
                    p_objField.Add("905", "ICS.NNE")
                    p_objField.Add("906", "ICS.IDCREAN")
                    p_objField.Add("907", "ICS.USEDEFAULT")
                ElseIf String.Compare(p_strTransType, "3001") = 0 OrElse String.Compare(p_strTransType, "-3") = 0 Then
                    ' REQ 5199
                    If String.Compare(p_strTransType, "3001") = 0 Then
                        ' "3001" adds the creditor entity, its signature address and the last-use
                        ' columns. Both "3001" and "-3" then get the common mandate block starting
                        ' at key 801.
                        p_objField.Add("802", "ENTITE.NOM")
                        ' The three address lines are joined with no separator. {fn concat} is an
                        ' ODBC escape that takes two arguments, hence the nesting; the driver maps
                        ' it to the native function, so one text serves every database.
                        p_objField.Add("803", "{fn concat ({fn concat (SIGN_ENT.ADRESSE1,SIGN_ENT.ADRESSE2)},SIGN_ENT.ADRESSE3)} AS CREAN_ADDR")
                        ' The signing entity's town, postal code and country stay under separate
                        ' keys; only the three street lines are merged into key 803.
                        p_objField.Add("804", "SIGN_ENT.VILLE")
                        p_objField.Add("805", "SIGN_ENT.CODE_POSTAL")
                        p_objField.Add("806", "SIGN_ENT.CODEPAYS")
                        ' DATE_TIME_CREA has no convert, DATE_FORMAT or TO_CHAR wrapper. Unlike
                        ' DATE_SIGN and DATE_MIGR below, it reaches the result set with the
                        ' column's own date type rather than as fixed-format text.
                        p_objField.Add("819", "MDTMASTER.DATE_TIME_CREA")
                        ' SOURCE and STATUS at keys 821 and 822 are plain MDTMASTER columns, and
                        ' "-3" gets neither key.
                        p_objField.Add("821", "MDTMASTER.SOURCE")
                        p_objField.Add("822", "MDTMASTER.STATUS")
                        ' Builds the creditor identifier from its parts, e.g. "FR" + "12" + "ZZZ"
                        ' + "123456" gives "FR12ZZZ123456"; ICS.NNE is not part of it.
                        p_objField.Add("841", "{fn concat ({fn concat ({fn concat (ICS.COUNTRY,ICS.KEYCTRL)},ICS.CODE)},ICS.IDCREAN)} AS CREAN_ICS")
                        ' The MDTEUTILSDDLAST keys 851 and 852 are added for "3001" only. The
                        ' query for that type must therefore reference MDTEUTILSDDLAST, while the
                        ' "-3" query need not.
                        p_objField.Add("851", "MDTEUTILSDDLAST.SEQ")
                        ' Dsn_FiType picks the SQL dialect: 1 gets T-SQL forms (convert, the dbo.
                        ' schema prefix), 3 gets DATE_FORMAT and every other value gets TO_CHAR.
                        ' Style 101, '%m/%d/%Y' and 'MM/DD/YYYY' all give month-first text, so the
                        ' exported string has the same shape on every database.
                        If Dsn_FiType = 1 Then
                            ' With no length given, T-SQL's convert produces varchar(30), which is
                            ' wide enough for the ten characters of the style 101 text.
                            p_objField.Add("852", "convert(varchar,MDTEUTILSDDLAST.DATECREA,101) AS DATECREA")
                        ElseIf Dsn_FiType = 3 Then
                            ' %m and %d are zero-padded, so month 7, day 3 becomes 07/03/ followed
                            ' by the four-digit year. That is ten characters in all, the same
                            ' width as the other two forms.
                            p_objField.Add("852", "DATE_FORMAT(MDTEUTILSDDLAST.DATECREA, '%m/%d/%Y') AS DATECREA")
                        Else
                            ' TO_CHAR is the fallback for every Dsn_FiType other than 1 and 3, so
                            ' an unrecognised value still yields SQL, in this dialect.
                            p_objField.Add("852", "TO_CHAR(MDTEUTILSDDLAST.DATECREA, 'MM/DD/YYYY') AS DATECREA")
                        End If
                    Else
                        ' For "-3" the ICS parts come as separate columns (843–850) instead of the
                        ' joined CREAN_ICS.
                        p_objField.Add("823", "MDTMASTER.PAYE")
                        ' Keys 823 and 824 exist only for "-3"; the "3001" list has no payee or
                        ' payer column at all.
                        p_objField.Add("824", "MDTMASTER.PAYEUR")
                        ' These four keys hold, in order, the parts that "3001" joins into
                        ' CREAN_ICS at key 841. Rebuilding the identifier for "-3" means
                        ' concatenating 843, 844, 845 and 846 in that order and leaving out NNE at
                        ' 849.
                        p_objField.Add("843", "ICS.COUNTRY")
                        p_objField.Add("844", "ICS.KEYCTRL")
                        p_objField.Add("845", "ICS.CODE")
                        p_objField.Add("846", "ICS.IDCREAN")
                        ' Keys 847 to 850 select the same ICS columns that "-4" puts under 908,
                        ' 901, 905 and 907; only the key numbers differ between the two kinds.
                        p_objField.Add("847", "ICS.ICSLOGO")
                        p_objField.Add("848", "ICS.CREAN")
                        p_objField.Add("849", "ICS.NNE")
                        p_objField.Add("850", "ICS.USEDEFAULT")
                    End If
                    ' Common to "3001" and "-3".
                    p_objField.Add("801", "MDTMASTER.REFERENCE")
                    ' Every Add in this common block runs for both "3001" and "-3". A key used
                    ' here can't also be added in either arm above, or the second Add throws.
                    p_objField.Add("855", "MDTMASTER.REFBEFMIGR")
                    ' Keys 807 to 810, 842 and 815 read the beneficiary record, so the query for
                    ' "3001" and "-3" must make BENEF available under that name.
                    p_objField.Add("807", "BENEF.BENEF_LABEL")
                    p_objField.Add("808", "BENEF.BENEF_ADDRESS")
                    p_objField.Add("809", "BENEF.BENEF_TOWN")
                    p_objField.Add("842", "BENEF.BENEF_POST_CODE")
                    p_objField.Add("810", "BENEF.BENEF_COUNTRY")
                    p_objField.Add("815", "BENEF.BENEF_BIC_CODE")
                    ' m_IbanRib is called twice per expression, and its returned text is pasted
                    ' into the SQL rather than bound as a parameter. The check key is computed
                    ' over the first copy and the second copy is appended. Both calls must
                    ' therefore return the same expression, or the key won't match the digits that
                    ' follow it.
                    If Dsn_FiType = 1 Then
                        ' The IBAN is built as bank country + check key from CALCULCLEIBAN + RIB,
                        ' e.g. "FR" + "76" + RIB. The function is called with the dbo. prefix only
                        ' under T-SQL, so there it has to live in that schema, and elsewhere it is
                        ' called unqualified. For the listed countries the BIC's bank code goes
                        ' before the RIB, as for key 221.
                        p_objField.Add("816", "{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,dbo.CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & m_IbanRib() & "))}," & m_IbanRib() & ")} AS PAYOR_IBANACCT")
                    Else
                        ' PAYOR_IBANACCT is also the alias at key 716 for "20", so a consumer
                        ' reading by column name finds the computed IBAN under one name for both
                        ' mandate kinds.
                        p_objField.Add("816", "{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & m_IbanRib() & "))}," & m_IbanRib() & ")} AS PAYOR_IBANACCT")
                    End If

                    p_objField.Add("817", "MDTMASTER.RECURRENCE")
                    If Dsn_FiType = 1 Then
                        ' DATE_SIGN gets the same month-first formatting per dialect as the other
                        ' mandate dates. In all three dialects a null date stays null.
                        p_objField.Add("818", "convert(varchar,MDTMASTER.DATE_SIGN,101) AS DATE_SIGN")
                    ElseIf Dsn_FiType = 3 Then
                        p_objField.Add("818", "DATE_FORMAT(MDTMASTER.DATE_SIGN, '%m/%d/%Y') AS DATE_SIGN")
                    Else
                        p_objField.Add("818", "TO_CHAR(MDTMASTER.DATE_SIGN, 'MM/DD/YYYY') AS DATE_SIGN")
                    End If
                    ' Keys 827 to 840 are plain MDTMASTER columns; among them only DATE_MIGR needs
                    ' a per-dialect wrapper.
                    p_objField.Add("827", "MDTMASTER.DATE_SIGN_WHERE")
                    p_objField.Add("828", "MDTMASTER.DATE_MIGR_FLAG")
                    If Dsn_FiType = 1 Then
                        ' The alias keeps the formatted text under the column's own name, as with
                        ' DATE_SIGN and DATECREA, so a consumer reading by name sees the same
                        ' column names on every database.
                        p_objField.Add("829", "convert(varchar,MDTMASTER.DATE_MIGR,101) AS DATE_MIGR")
                    ElseIf Dsn_FiType = 3 Then
                        p_objField.Add("829", "DATE_FORMAT(MDTMASTER.DATE_MIGR, '%m/%d/%Y') AS DATE_MIGR")
                    Else
                        p_objField.Add("829", "TO_CHAR(MDTMASTER.DATE_MIGR, 'MM/DD/YYYY') AS DATE_MIGR")
                    End If
                    p_objField.Add("830", "MDTMASTER.CNT_NUM_ID")
                    p_objField.Add("831", "MDTMASTER.CNT_DESC")
                    p_objField.Add("832", "MDTMASTER.CNT_ID_DEB")
                    p_objField.Add("833", "MDTMASTER.CNT_DEB_PAY_FOR_NAME")
                    p_objField.Add("834", "MDTMASTER.CNT_DEB_PAY_FOR_ID")
                    p_objField.Add("835", "MDTMASTER.CNT_CREAN_PAY_FOR_NAME")
                    p_objField.Add("836", "MDTMASTER.CNT_CREAN_PAY_FOR_ID")
                    p_objField.Add("837", "MDTMASTER.INFO_CPLT_BACK")
                    p_objField.Add("838", "MDTMASTER.INFO_CPLT_OTHER")
                    p_objField.Add("839", "MDTMASTER.INFO_CPLT_LANG")
                    p_objField.Add("840", "MDTMASTER.SCHEMASDD")
                    p_objField.Add("853", "MDTMASTER.URLGEN")
                    ' Key 811 falls numerically among the BENEF address keys but reads an
                    ' MDTMASTER column, as does 854 beside it.
                    p_objField.Add("811", "MDTMASTER.PAYEUR_EMAIL")
                    p_objField.Add("854", "MDTMASTER.PAYEUR_TELEPHONE")
                ElseIf String.Compare(p_strTransType, "3002") = 0 Then
                    ' REQ 5199
                    p_objField.Add("1001", "MDTEUTILSDD.REFERENCE")
                    ' Keys 1001–1007 here overlap the S_TFI keys used for types "1000"–"1006".
                    ' They never meet because one call fills one type.
                    p_objField.Add("1002", "MDTEUTILSDD.SCHEMASDD")
                    ' The same expression and alias as key 841 for "3001", but under key 1003, so
                    ' both kinds expose the joined creditor identifier as CREAN_ICS.
                    p_objField.Add("1003", "{fn concat ({fn concat ({fn concat (ICS.COUNTRY,ICS.KEYCTRL)},ICS.CODE)},ICS.IDCREAN)} AS CREAN_ICS")
                    ' BENEF_LABEL is the only column for "3002" that comes from neither
                    ' MDTEUTILSDD nor ICS, so this query must reach BENEF as well.
                    p_objField.Add("1004", "BENEF.BENEF_LABEL")
                    p_objField.Add("1005", "MDTEUTILSDD.SEQ")
                    ' SEQ and REFTRN are raw columns; only DATEUTIL below needs a per-dialect
                    ' wrapper.
                    p_objField.Add("1006", "MDTEUTILSDD.REFTRN")
                    If Dsn_FiType = 1 Then
                        ' DATEUTIL is month-first like the mandate dates, not day-first like the
                        ' transfer dates.
                        p_objField.Add("1007", "convert(varchar,MDTEUTILSDD.DATEUTIL,101) AS DATEUTIL")
                    ElseIf Dsn_FiType = 3 Then
                        p_objField.Add("1007", "DATE_FORMAT(MDTEUTILSDD.DATEUTIL, '%m/%d/%Y') AS DATEUTIL")
                    Else
                        p_objField.Add("1007", "TO_CHAR(MDTEUTILSDD.DATEUTIL, 'MM/DD/YYYY') AS DATEUTIL")
                    End If
                End If
            ElseIf String.Compare(p_strTransType, "2000") = 0 OrElse String.Compare(p_strTransType, "2001") = 0 OrElse _
                    String.Compare(p_strTransType, "2002") = 0 OrElse String.Compare(p_strTransType, "2003") = 0 OrElse _
                    String.Compare(p_strTransType, "2004") = 0 OrElse String.Compare(p_strTransType, "2005") = 0 Then
                ' Type "2002" reads the history table HST_TRS only.
                If String.Compare(p_strTransType, "2002") = 0 Then
                    ' The "2002" list is nine consecutive keys, 4000 to 4008. DATETIME has no
                    ' dialect formatting, so it keeps the column's own type.
                    p_objField.Add("4000", "HST_TRS.DATETIME")
                    p_objField.Add("4001", "HST_TRS.DESCTRN")
                    p_objField.Add("4002", "HST_TRS.VPNAME")
                    p_objField.Add("4003", "HST_TRS.FUNCNAME")
                    p_objField.Add("4004", "HST_TRS.NUMREQINT")
                    p_objField.Add("4005", "HST_TRS.NUMSESS")
                    ' TYPE here is the HST_TRS column of that name, unrelated to the kind passed
                    ' in p_strTransType.
                    p_objField.Add("4006", "HST_TRS.TYPE")
                    p_objField.Add("4007", "HST_TRS.VTNAME")
                    p_objField.Add("4008", "HST_TRS.VUNAME")
                ElseIf String.Compare(p_strTransType, "2003") = 0 OrElse String.Compare(p_strTransType, "2005") = 0 Then
                    ' In this branch every key is added under a test of "2003" or "2005". The
                    ' shared keys 3002, 3009, 3010, 3011 and 3014 read VIR/STATUS_VIR for "2003"
                    ' and REMISE/STATUS_REMISE for "2005"; each pair must stay mutually exclusive
                    ' or Add throws on the second entry.
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' For VIR_TYPE 6 the account columns swap: ACCTFROM becomes a blank and
                        ' ACCT_FROM is reported as ACCTTO. A null VIR_TYPE takes the ELSE arms.
                        p_objField.Add("3000", "CASE WHEN VIR.VIR_TYPE = 6 THEN ' ' ELSE VIR.ACCT_FROM END AS ACCTFROM")
                    End If
                    ' Each Add here sits under its own single-type test. "2003" ends up with keys
                    ' 3000 to 3011 and 3014, and "2005" with 3002 and 3009 to 3015.
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' VIR_TYPE 6 with ACCT_FROM "A" gives ACCTFROM ' ' and ACCTTO "A".
                        ' VIR_TYPE 1 with ACCT_FROM "A" and ACCT_TO "B" gives "A" and "B". For
                        ' type 6, ACCT_TO is never read.
                        p_objField.Add("3001", "CASE WHEN VIR.VIR_TYPE = 6 THEN VIR.ACCT_FROM ELSE VIR.ACCT_TO END AS ACCTTO")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' STATUS_DATE comes raw, without date formatting, from the kind's status
                        ' table: STATUS_VIR here and STATUS_REMISE for "2005".
                        p_objField.Add("3002", "STATUS_VIR.STATUS_DATE")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        p_objField.Add("3002", "STATUS_REMISE.STATUS_DATE")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' OP_DATE, AMOUNT, IDTRSVIR, PAYEUR, PAYE and REFERENCE are "2003" only. A
                        ' "2005" list has none of them and carries the batch total in key 3015
                        ' instead.
                        p_objField.Add("3003", "VIR.OP_DATE")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3004", "VIR.AMOUNT")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3005", "VIR.IDTRSVIR")
                    End If
                    ' REQ 5199
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3006", "VIR.PAYEUR")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3007", "VIR.PAYE")
                    End If
                    ' Req 5295
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3008", "VIR.REFERENCE")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' For a given kind, the status at 3009, the status user at 3011 and the
                        ' date at 3002 all read the same status table.
                        p_objField.Add("3009", "STATUS_VIR.STATUS")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        p_objField.Add("3009", "STATUS_REMISE.STATUS")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' For "2005" the type comes from REMISE.VIR_TYPE, a column of the batch
                        ' itself, not from any one transfer.
                        p_objField.Add("3010", "VIR.VIR_TYPE")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        p_objField.Add("3010", "REMISE.VIR_TYPE")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        p_objField.Add("3011", "STATUS_VIR.STATUS_VUNAME")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        p_objField.Add("3011", "STATUS_REMISE.STATUS_VUNAME")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        ' A scalar subquery may return at most one value, so this expects all
                        ' transfers of the batch to share one DONORDRE. A batch with no transfers
                        ' gives null.
                        p_objField.Add("3012", "(SELECT distinct(VIR.DONORDRE)FROM VIR WHERE VIR.IDREMISE = REMISE.IDREMISE) AS DONORDRE")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        ' LIB_REMISE is "2005" only; "2003" rows expose the batch only through its
                        ' identifier at key 3014.
                        p_objField.Add("3013", "REMISE.LIB_REMISE")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        p_objField.Add("3014", "REMISE.IDREMISE")
                    End If
                    If String.Compare(p_strTransType, "2003") = 0 Then
                        ' For "2003" key 3014 reads the transfer's own IDREMISE, and for "2005"
                        ' the batch's IDREMISE, so the key holds a batch identifier for both
                        ' kinds.
                        p_objField.Add("3014", "VIR.IDREMISE")
                    End If
                    If String.Compare(p_strTransType, "2005") = 0 Then
                        ' A batch whose transfers have amounts 100.00, 250.50 and 49.50 gives
                        ' TOTARITH 400.00. A batch with no transfers gives null rather than 0,
                        ' since SQL SUM over no rows is null.
                        p_objField.Add("3015", "(SELECT SUM(VIR.AMOUNT)FROM VIR WHERE VIR.IDREMISE = REMISE.IDREMISE) AS TOTARITH")
                    End If
                ElseIf String.Compare(p_strTransType, "2004") = 0 Then
                    ' "2004" reads status, status date and status user from WMSTATUS_S_TFI, while
                    ' "2000" and "2001" read them from WMFILE.
                    p_objField.Add("2000", "WMFILE.REFTFI")
                    ' Apart from the three status keys, "2004" selects the same WMFILE columns
                    ' under the same keys as "2000". No kind in this group gets key 2015, so the
                    ' key range has a gap there.
                    p_objField.Add("2001", "WMFILE.IDFIC")
                    p_objField.Add("2002", "WMFILE.VPNAME")
                    p_objField.Add("2003", "WMFILE.TYPEPTC")
                    p_objField.Add("2004", "WMFILE.VXNAME")
                    p_objField.Add("2005", "WMFILE.VCNAME")
                    p_objField.Add("2006", "WMFILE.VBNAME")
                    p_objField.Add("2007", "WMFILE.NAMEFICORI")
                    p_objField.Add("2008", "WMFILE.CORRID")
                    p_objField.Add("2009", "WMFILE.CONTRACTMODE")
                    ' Because status fields come from WMSTATUS_S_TFI, the "2004" query must reach
                    ' that table as well as WMFILE. Key 2020 is added for "2004" only.
                    p_objField.Add("2010", "WMSTATUS_S_TFI.STATUS")
                    p_objField.Add("2011", "WMFILE.REFEXT")
                    p_objField.Add("2012", "WMSTATUS_S_TFI.STATUS_DATE")
                    p_objField.Add("2013", "WMFILE.NBR_TRANS")
                    p_objField.Add("2014", "WMFILE.AMOUNT")
                    p_objField.Add("2016", "WMFILE.DATEEXEC")
                    p_objField.Add("2017", "WMFILE.URGENT")
                    p_objField.Add("2018", "WMFILE.APPORI")
                    p_objField.Add("2019", "WMFILE.REFANTTFI")
                    p_objField.Add("2020", "WMSTATUS_S_TFI.STATUS_VUNAME")
                Else
                    ' Reached for "2000" and "2001" only. "2001" gets the shared WMFILE subset and
                    ' lacks keys 2000, 2008 and 2013–2019.
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        ' "2001" is the only other type that reaches this arm, so it skips every
                        ' Add guarded by a "2000" test.
                        p_objField.Add("2000", "WMFILE.REFTFI")
                    End If
                    p_objField.Add("2001", "WMFILE.IDFIC")
                    p_objField.Add("2002", "WMFILE.VPNAME")
                    p_objField.Add("2003", "WMFILE.TYPEPTC")
                    p_objField.Add("2004", "WMFILE.VXNAME")
                    p_objField.Add("2005", "WMFILE.VCNAME")
                    p_objField.Add("2006", "WMFILE.VBNAME")
                    p_objField.Add("2007", "WMFILE.NAMEFICORI")
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2008", "WMFILE.CORRID")
                    End If
                    p_objField.Add("2009", "WMFILE.CONTRACTMODE")
                    ' For "2000" and "2001" the status and status date are WMFILE's own columns,
                    ' and neither kind gets a status user key.
                    p_objField.Add("2010", "WMFILE.STATUS")
                    p_objField.Add("2011", "WMFILE.REFEXT")
                    p_objField.Add("2012", "WMFILE.STATUS_DATE")
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2013", "WMFILE.NBR_TRANS")
                    End If
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2014", "WMFILE.AMOUNT")
                    End If
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2016", "WMFILE.DATEEXEC")
                    End If
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2017", "WMFILE.URGENT")
                    End If
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2018", "WMFILE.APPORI")
                    End If
                    If String.Compare(p_strTransType, "2000") = 0 Then
                        p_objField.Add("2019", "WMFILE.REFANTTFI")
                    End If
                End If
            ElseIf String.Compare(p_strTransType, "1000") = 0 OrElse String.Compare(p_strTransType, "1001") = 0 OrElse _
                    String.Compare(p_strTransType, "1002") = 0 OrElse String.Compare(p_strTransType, "1003") = 0 OrElse _
                    String.Compare(p_strTransType, "1004") = 0 Or String.Compare(p_strTransType, "1005") = 0 OrElse _
                    String.Compare(p_strTransType, "1006") = 0 Then
                ' All seven codes "1000"–"1006" get the same S_TFI list; the code value does not
                ' change it.
                p_objField.Add("1001", "S_TFI.APP_TFI")
                ' Keys 1001 to 1030 are added for each of the seven codes, and nothing inside this
                ' arm looks at the code again.
                p_objField.Add("1002", "S_TFI.VPS_TFI")
                p_objField.Add("1003", "S_TFI.PROL_TFI")
                p_objField.Add("1004", "S_TFI.VFS_TFI")
                p_objField.Add("1005", "S_TFI.VC_TFI")
                p_objField.Add("1006", "S_TFI.BNK_TFI")
                p_objField.Add("1007", "S_TFI.FILN_TFI")
                p_objField.Add("1008", "S_TFI.SIZE_TFI")
                p_objField.Add("1009", "S_TFI.CRED_TFI")
                p_objField.Add("1010", "S_TFI.PRED_TFI")
                ' Signature progress as RAN_TFI + " / " + NBPTR_TFI, e.g. "2 / 3".
                p_objField.Add("1011", "{fn concat ({fn concat (S_TFI.RAN_TFI,' / ')},S_TFI.NBPTR_TFI)} AS S_TFI_SIGNATURES")
                p_objField.Add("1012", "S_TFI.REFEXT_TFI")
                p_objField.Add("1013", "S_TFI.REFANT_TFI")
                ' Reports the later of the two signature dates. If either date is null the
                ' comparison is not true, so S2D_TFI is returned, which is null when only S2D_TFI
                ' is missing.
                p_objField.Add("1014", "CASE WHEN S_TFI.S1D_TFI > S_TFI.S2D_TFI THEN S_TFI.S1D_TFI ELSE S_TFI.S2D_TFI END AS S_TFI_DATESIGN")
                ' Keys 1015 and 1016 select the literal 1 rather than a column.
                p_objField.Add("1015", "1")
                ' Neither literal has an alias, so these result columns are named by the database,
                ' and both carry the value 1 in every row.
                p_objField.Add("1016", "1")
                ' TOT_TFI and REF0 to REF9 are exported raw; the ten REF columns take consecutive
                ' keys 1020 to 1029.
                p_objField.Add("1017", "S_TFI.TOT_TFI")
                p_objField.Add("1018", "S_TFI.RECTO_TFI")
                p_objField.Add("1019", "S_TFI.DESCRIPT_TFI")
                p_objField.Add("1020", "S_TFI.REF0_TFI")
                p_objField.Add("1021", "S_TFI.REF1_TFI")
                p_objField.Add("1022", "S_TFI.REF2_TFI")
                p_objField.Add("1023", "S_TFI.REF3_TFI")
                p_objField.Add("1024", "S_TFI.REF4_TFI")
                p_objField.Add("1025", "S_TFI.REF5_TFI")
                p_objField.Add("1026", "S_TFI.REF6_TFI")
                p_objField.Add("1027", "S_TFI.REF7_TFI")
                p_objField.Add("1028", "S_TFI.REF8_TFI")
                p_objField.Add("1029", "S_TFI.REF9_TFI")
                p_objField.Add("1030", "S_TFI.AMOUNTDEV_TFI")
            ElseIf String.Compare(p_strTransType, "-2") = 0 Then
                ' "-2" gets a subset of the "20" mandate keys 701–728, with the same columns under
                ' the same keys, but none of the SIGN_ENT, BENEF or MANDATHST columns.
                p_objField.Add("701", "MANDAT.REFERENCE")
                ' Keys 701 and 706 select the same columns as under "20". "-2" has no 702 to 705,
                ' 707 to 716 or 719 to 722.
                p_objField.Add("706", "MANDAT.IDCREAN")
                p_objField.Add("723", "MANDAT.PAYE")
                p_objField.Add("724", "MANDAT.PAYEUR")
                p_objField.Add("717", "MANDAT.RECURRENCE")
                If Dsn_FiType = 1 Then
                    ' "-2" uses the same month-first formats as "20", so DATE_SIGN and DATE_MIGR
                    ' have the same shape for both kinds.
                    p_objField.Add("718", "convert(varchar,MANDAT.DATE_SIGN,101) AS DATE_SIGN")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("718", "DATE_FORMAT(MANDAT.DATE_SIGN, '%m/%d/%Y') AS DATE_SIGN")
                Else
                    p_objField.Add("718", "TO_CHAR(MANDAT.DATE_SIGN, 'MM/DD/YYYY') AS DATE_SIGN")
                End If
                p_objField.Add("725", "MANDAT.REFBEFMIGR")
                p_objField.Add("726", "MANDAT.DATE_MIGR_FLAG")
                If Dsn_FiType = 1 Then
                    p_objField.Add("727", "convert(varchar,MANDAT.DATE_MIGR,101) AS DATE_MIGR")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("727", "DATE_FORMAT(MANDAT.DATE_MIGR, '%m/%d/%Y') AS DATE_MIGR")
                Else
                    p_objField.Add("727", "TO_CHAR(MANDAT.DATE_MIGR, 'MM/DD/YYYY') AS DATE_MIGR")
                End If
                p_objField.Add("728", "MANDAT.CNT_DESC")
            ElseIf String.Compare(p_strTransType, "20") = 0 Then
                ' The "20" list covers every key from 701 to 728 with no gap, each added once.
                p_objField.Add("701", "MANDAT.REFERENCE")
                ' The entity is exported as payee and BENEF as payor, through the PAYEE_* and
                ' PAYOR_* aliases.
                p_objField.Add("702", "ENTITE.NOM AS PAYEE_NAME")
                ' The address reads SIGN_ENT while the name at 702 reads ENTITE, so the "20" query
                ' must reach both tables.
                p_objField.Add("703", "{fn concat ({fn concat (SIGN_ENT.ADRESSE1, SIGN_ENT.ADRESSE2)},SIGN_ENT.ADRESSE3)} AS PAYEE_ADDRESS")
                p_objField.Add("704", "SIGN_ENT.VILLE AS PAYEE_TOWN")
                p_objField.Add("705", "SIGN_ENT.CODEPAYS AS PAYEE_COUNTRYCODE")
                p_objField.Add("706", "MANDAT.IDCREAN")
                p_objField.Add("707", "BENEF.BENEF_LABEL AS PAYOR_NAME")
                p_objField.Add("708", "BENEF.BENEF_ADDRESS AS PAYOR_ADDR")
                p_objField.Add("709", "BENEF.BENEF_TOWN AS PAYOR_TOWN")
                p_objField.Add("710", "BENEF.BENEF_COUNTRY AS PAYOR_COUNTRYCODE")
                p_objField.Add("711", "BENEF.BENEF_BANK_NAME AS PAYOR_BANKNAME")
                p_objField.Add("712", "BENEF.BENEF_BANK_ADDRESS AS PAYOR_BANKADDR")
                p_objField.Add("713", "BENEF.BENEF_BANK_TOWN AS PAYOR_BANKTOWN")
                p_objField.Add("714", "BENEF.BENEF_BANK_COUNTRY AS PAYOR_BANKCOUNTRYCODE")
                p_objField.Add("715", "BENEF.BENEF_BIC_CODE AS PAYOR_BANKCODEBIC")
                If Dsn_FiType = 1 Then
                    p_objField.Add("716", "{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,dbo.CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & m_IbanRib() & "))}," & m_IbanRib() & ")} AS PAYOR_IBANACCT")
                Else
                    p_objField.Add("716", "{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & m_IbanRib() & "))}," & m_IbanRib() & ")} AS PAYOR_IBANACCT")
                End If

                p_objField.Add("717", "MANDAT.RECURRENCE")
                ' REQ 5199
                If Dsn_FiType = 1 Then
                    p_objField.Add("718", "convert(varchar,MANDAT.DATE_SIGN,101) AS DATE_SIGN")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("718", "DATE_FORMAT(MANDAT.DATE_SIGN, '%m/%d/%Y') AS DATE_SIGN")
                Else
                    p_objField.Add("718", "TO_CHAR(MANDAT.DATE_SIGN, 'MM/DD/YYYY') AS DATE_SIGN")
                End If
                If Dsn_FiType = 1 Then
                    ' Style 101 gives the date and style 108 the time as hh:mi:ss. Joined with a
                    ' space they match the TO_CHAR 'MM/DD/YYYY HH24:MI:SS' form in the other
                    ' branch.
                    p_objField.Add("719", "convert(varchar,MANDAT.DATE_TIME_CREA,101) + ' ' + convert(varchar,MANDAT.DATE_TIME_CREA,108) AS DATE_TIME_CREA")
                ElseIf Dsn_FiType = 3 Then
                    ' %H is the 24-hour hour, %i the minutes and %s the seconds. A creation time
                    ' of 14:05:09 is written as the month-first date, a space and 14:05:09,
                    ' matching T-SQL style 108 and TO_CHAR HH24:MI:SS.
                    p_objField.Add("719", "DATE_FORMAT(MANDAT.DATE_TIME_CREA, '%m/%d/%Y %H:%i:%s') AS DATE_TIME_CREA")
                Else
                    p_objField.Add("719", "TO_CHAR(MANDAT.DATE_TIME_CREA, 'MM/DD/YYYY HH24:MI:SS') AS DATE_TIME_CREA")
                End If
                If Dsn_FiType = 1 Then
                    ' DATELASTMDF comes from MANDATHST.DATE_TIME_CREA, the creation time of the
                    ' history row, not from MANDAT.
                    p_objField.Add("720", "convert(varchar,MANDATHST.DATE_TIME_CREA,101) + ' ' + convert(varchar,MANDATHST.DATE_TIME_CREA,108) AS DATELASTMDF")
                ElseIf Dsn_FiType = 3 Then
                    ' Because this key reads MANDATHST, the "20" query must make that table
                    ' available under that name; "-2" has no key 720 and doesn't reference it.
                    p_objField.Add("720", "DATE_FORMAT(MANDATHST.DATE_TIME_CREA, '%m/%d/%Y %H:%i:%s') AS DATELASTMDF")
                Else
                    p_objField.Add("720", "TO_CHAR(MANDATHST.DATE_TIME_CREA, 'MM/DD/YYYY HH24:MI:SS') AS DATELASTMDF")
                End If
                ' SOURCE and STATUS at 721 and 722, like the creation and modification times,
                ' exist for "20" only.
                p_objField.Add("721", "MANDAT.SOURCE")
                p_objField.Add("722", "MANDAT.STATUS")
                p_objField.Add("723", "MANDAT.PAYE")
                p_objField.Add("724", "MANDAT.PAYEUR")
                p_objField.Add("725", "MANDAT.REFBEFMIGR")
                p_objField.Add("726", "MANDAT.DATE_MIGR_FLAG")
                If Dsn_FiType = 1 Then
                    p_objField.Add("727", "convert(varchar,MANDAT.DATE_MIGR,101) AS DATE_MIGR")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("727", "DATE_FORMAT(MANDAT.DATE_MIGR, '%m/%d/%Y') AS DATE_MIGR")
                Else
                    p_objField.Add("727", "TO_CHAR(MANDAT.DATE_MIGR, 'MM/DD/YYYY') AS DATE_MIGR")
                End If
                p_objField.Add("728", "MANDAT.CNT_DESC")
            ElseIf String.Compare(p_strTransType, "0") = 0 OrElse String.Compare(p_strTransType, "-5") = 0 Then
                ' Types "0" and "-5" export the beneficiary record itself: keys 186–225 plus 242.
                p_objField.Add("186", "BENEF.TYPE")
                ' The raw BENEF_NAME sits under 187, while BENEF_LABEL is the last key, 225.
                p_objField.Add("187", "BENEF.BENEF_NAME")
                p_objField.Add("188", "BENEF.ID_NATIONAL")
                p_objField.Add("189", "BENEF.BENEF_ID_OTHER_TYPE")
                p_objField.Add("190", "BENEF.BENEF_ID_OTHER")
                p_objField.Add("191", "BENEF.BENEF_ADDRESS")
                p_objField.Add("192", "BENEF.BENEF_POST_CODE")
                p_objField.Add("193", "BENEF.BENEF_TOWN")
                p_objField.Add("194", "BENEF.BENEF_COUNTRY")
                p_objField.Add("195", "BENEF.BENEF_NON_RESIDENT")
                p_objField.Add("196", "BENEF.BENEF_INTERLOCUTEUR")
                p_objField.Add("197", "BENEF.BENEF_SERVICE")
                p_objField.Add("198", "BENEF.BENEF_TELEPHONE")
                p_objField.Add("199", "BENEF.BENEF_FAX")
                p_objField.Add("200", "BENEF.BENEF_EMAIL")
                p_objField.Add("201", "BENEF.BENEF_CODE_PROV")
                p_objField.Add("202", "BENEF.BENEF_STATE")
                p_objField.Add("203", "BENEF.PROPRIO_COMPTE")
                p_objField.Add("204", "BENEF.NOM_PROPRIO")
                p_objField.Add("205", "BENEF.ADDR_PROPRIO")
                p_objField.Add("206", "BENEF.CP_PROPRIO")
                p_objField.Add("207", "BENEF.VILLE_PROPRIO")
                p_objField.Add("208", "BENEF.AUTH_NUMBER")
                p_objField.Add("209", "BENEF.BENEF_BANK_NAME")
                p_objField.Add("210", "BENEF.BANK_ID_OTHER_TYPE")
                p_objField.Add("211", "BENEF.BANK_ID_OTHER")
                p_objField.Add("212", "BENEF.BENEF_BANK_ADDRESS")
                p_objField.Add("213", "BENEF.BENEF_BANK_POST_CO")
                p_objField.Add("214", "BENEF.BENEF_BANK_TOWN")
                p_objField.Add("215", "BENEF.BENEF_BANK_COUNTRY")
                p_objField.Add("216", "BENEF.BENEF_BIC_CODE")
                ' The same column BENEF_BIC_CODE1 sits under 242 here, under 243 for type "6"
                ' transfers and under 241 on the transfer payee side, so its key depends on the
                ' record kind.
                p_objField.Add("242", "BENEF.BENEF_BIC_CODE1")
                p_objField.Add("217", "BENEF.POSTAL_ACCOUNT")
                p_objField.Add("218", "BENEF.BANK_CODE_PROV")
                p_objField.Add("219", "BENEF.BANK_STATE")
                p_objField.Add("220", "BENEF.BENEF_RIB_TYPE")
                If Dsn_FiType = 1 Then
                    ' For the listed countries CALCULCLEIBAN receives the first four characters of
                    ' BENEF_BIC_CODE1 placed before the RIB, or of BENEF_BIC_CODE when
                    ' BENEF_BIC_CODE1 is shorter than four characters or null; for other countries
                    ' it receives the RIB alone. Example: BENEF_BIC_CODE1 "ABCDGB2L" with RIB
                    ' "12345612345678" passes "ABCD12345612345678". T-SQL spells the length
                    ' function len, the other dialect length.
                    p_objField.Add("221", "dbo.CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN len(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                Else
                    p_objField.Add("221", "CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN length(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                End If
                ' Key 221 yields only what CALCULCLEIBAN returns, and the RIB comes raw under 222.
                ' Unlike 716 and 816, nothing here joins country, key and RIB into one value.
                p_objField.Add("222", "BENEF.BENEF_RIB")
                p_objField.Add("223", "BENEF.DEVISE_ACCT")
                p_objField.Add("224", "BENEF.DOM_ACCT")
                p_objField.Add("225", "BENEF.BENEF_LABEL")
            Else
                ' Transfer records. This branch is also reached by null, empty or any type code
                ' not matched above. Keys 1–7 and 176 are common to every transfer type.
                p_objField.Add("1", "VIR.VIR_TYPE")
                p_objField.Add("2", "VIR.IDTRSVIR")
                p_objField.Add("3", "CAT_TRANS_PAY.LIBELLE AS LABEL")
                p_objField.Add("4", "VIR.STATUS")
                ' SOURCE 0 exports '0'; any other value, null included, exports '1'.
                p_objField.Add("5", "CASE WHEN VIR.SOURCE = 0 THEN '0' ELSE '1' END AS SOURCE")
                p_objField.Add("176", "VIR.IDBATCH")
                p_objField.Add("6", "VIR.BANKEMET")
                p_objField.Add("7", "VIR.DONORDRE")
                ' For type "6" the ordering side (keys 8–34) comes from BENEF, with the recipient
                ' label resolved through getBenefData. Other types take keys 9–34 from ENT_PAYEUR,
                ' AG_PAYEUR and CPTE_PAYEUR.
                If String.Compare(p_strTransType, "6") = 0 Then
                    ' getBenefData computes the recipient label at 229 from the recipient and
                    ' VPNAME. Like CALCULCLEIBAN, it is prefixed with dbo. only when Dsn_FiType is
                    ' 1.
                    If Dsn_FiType = 1 Then
                        ' The third getBenefData argument equals this field's own key, 229; the
                        ' call at key 227 below passes 227 the same way.
                        p_objField.Add("229", "dbo.getBenefData(VIR.DESTINATAIRE,VIR.VPNAME,229,VIR.IS_DESTINATAIRE_TIERS_OCC,VIR.IDTRSVIR) AS DESTINATAIRE_LABEL")
                    Else
                        p_objField.Add("229", "getBenefData(VIR.DESTINATAIRE,VIR.VPNAME,229,VIR.IS_DESTINATAIRE_TIERS_OCC,VIR.IDTRSVIR) AS DESTINATAIRE_LABEL")
                    End If
                    ' The raw recipient is kept at 175 beside its resolved label at 229, so both
                    ' values reach the result.
                    p_objField.Add("175", "VIR.DESTINATAIRE")
                    ' For type "6" key 8 holds VIR.BENEF_NAME and key 226 the BENEF label. Other
                    ' types put VIR.BENEF_NAME under 36 and VIR.PAYEUR under 226.
                    p_objField.Add("8", "VIR.BENEF_NAME")
                    p_objField.Add("226", "BENEF.BENEF_LABEL")
                    p_objField.Add("9", "BENEF.ID_NATIONAL")
                    p_objField.Add("10", "BENEF.BENEF_ID_OTHER_TYPE")
                    p_objField.Add("11", "BENEF.BENEF_ID_OTHER")
                    p_objField.Add("12", "BENEF.BENEF_ADDRESS")
                    p_objField.Add("13", "BENEF.BENEF_POST_CODE")
                    p_objField.Add("153", "BENEF.BENEF_CODE_PROV")
                    p_objField.Add("14", "BENEF.BENEF_TOWN")
                    p_objField.Add("154", "BENEF.BENEF_STATE")
                    p_objField.Add("15", "BENEF.BENEF_COUNTRY")
                    p_objField.Add("16", "BENEF.BENEF_NON_RESIDENT")
                    p_objField.Add("17", "BENEF.BENEF_INTERLOCUTEUR")
                    p_objField.Add("18", "BENEF.BENEF_SERVICE")
                    p_objField.Add("19", "BENEF.BENEF_TELEPHONE")
                    p_objField.Add("20", "BENEF.BENEF_FAX")
                    p_objField.Add("21", "BENEF.BENEF_EMAIL")
                    p_objField.Add("22", "BENEF.BENEF_BANK_NAME")
                    p_objField.Add("23", "BENEF.BANK_ID_OTHER_TYPE")
                    p_objField.Add("24", "BENEF.BANK_ID_OTHER")
                    p_objField.Add("25", "BENEF.BENEF_BANK_ADDRESS")
                    p_objField.Add("26", "BENEF.BENEF_BANK_POST_CO")
                    p_objField.Add("152", "BENEF.BANK_CODE_PROV")
                    p_objField.Add("27", "BENEF.BENEF_BANK_TOWN")
                    p_objField.Add("155", "BENEF.BANK_STATE")
                    p_objField.Add("28", "BENEF.BENEF_BANK_COUNTRY")
                    p_objField.Add("29", "BENEF.BENEF_BIC_CODE") 'PWI01487
                    p_objField.Add("243", "BENEF.BENEF_BIC_CODE1")
                    p_objField.Add("30", "BENEF.BENEF_RIB_TYPE") 'PWI01487
                    If Dsn_FiType = 1 Then
                        ' T-SQL's len ignores trailing blanks. A BENEF_BIC_CODE1 such as "AB"
                        ' followed by spaces counts as two characters and takes the BENEF_BIC_CODE
                        ' path.
                        p_objField.Add("31", "dbo.CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN len(BENEF.BENEF_BIC_CODE1) >=4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                    Else
                        p_objField.Add("31", "CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN length(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                    End If
                    p_objField.Add("32", "BENEF.BENEF_RIB")
                    p_objField.Add("33", "BENEF.DEVISE_ACCT")
                    p_objField.Add("34", "BENEF.DOM_ACCT")
                    ' {fn SIGN} reduces PROPRIO_COMPTE to -1, 0 or 1.
                    p_objField.Add("164", "{fn SIGN(BENEF.PROPRIO_COMPTE)} AS PROPRIO_COMPTE")
                    p_objField.Add("165", "BENEF.NOM_PROPRIO")
                    p_objField.Add("166", "BENEF.ADDR_PROPRIO")
                    p_objField.Add("167", "BENEF.CP_PROPRIO")
                    p_objField.Add("168", "BENEF.VILLE_PROPRIO")
                    ' Key 249 exports ECO_MOTIF for type "6" only; every transfer type also sees
                    ' ECO_MOTIF through the fallback in key 110.
                    p_objField.Add("249", "VIR.ECO_MOTIF")
                Else
                    ' For every type but "6", VIR.BENEF_NAME sits under 36. Its resolved label
                    ' goes under 227, and getBenefData receives the IS_BENEF_NAME_TIERS_OCC flag
                    ' instead of the recipient flag used at 229.
                    p_objField.Add("36", "VIR.BENEF_NAME")
                    If Dsn_FiType = 1 Then
                        p_objField.Add("227", "dbo.getBenefData(VIR.BENEF_NAME,VIR.VPNAME,227,VIR.IS_BENEF_NAME_TIERS_OCC,VIR.IDTRSVIR) AS VIR_BENEF_LABEL")
                    Else
                        p_objField.Add("227", "getBenefData(VIR.BENEF_NAME,VIR.VPNAME,227,VIR.IS_BENEF_NAME_TIERS_OCC,VIR.IDTRSVIR) AS VIR_BENEF_LABEL")
                    End If
                    '---- Payee ---
                    p_objField.Add("226", "VIR.PAYEUR")
                    ' Keys 9–34 here name payer entity, agency and account columns, while the type
                    ' "6" branch gives the same keys to BENEF columns; only the key numbers line
                    ' up between the two.
                    p_objField.Add("9", "ENT_PAYEUR.ID_ENTREPRISE AS ENT_PAYEUR_ID_ENTREPRISE")
                    p_objField.Add("10", "ENT_PAYEUR.TYPE_AUTRE_IDENT AS ENT_PAYEUR_TYPE_AUTRE_IDENT")
                    p_objField.Add("11", "ENT_PAYEUR.ID_ENTREPRISE_OTHE AS ENT_PAYEUR_ID_ENTREPRISE_OTHE")
                    ' The payer entity address joins two lines, while the agency address at key 25
                    ' joins three.
                    p_objField.Add("12", "{fn concat (ENT_PAYEUR.ADRESSE1, ENT_PAYEUR.ADRESSE2)} AS ENT_PAYEUR_ADDRESS")
                    p_objField.Add("13", "ENT_PAYEUR.CODE_POSTAL AS ENT_PAYEUR_CODE_POSTAL")
                    p_objField.Add("153", "ENT_PAYEUR.REGION AS ENT_PAYEUR_REGION")
                    p_objField.Add("14", "ENT_PAYEUR.VILLE AS ENT_PAYEUR_VILLE")
                    p_objField.Add("154", "ENT_PAYEUR.ETAT AS ENT_PAYEUR_ETAT")
                    ' {fn rtrim} drops trailing spaces from the codes exported here and below:
                    ' country, agency, BIC, account and currency.
                    p_objField.Add("15", "{fn rtrim(ENT_PAYEUR.CODEPAYS)} AS ENT_PAYEUR_CODEPAYS")
                    p_objField.Add("16", "ENT_PAYEUR.NONRESIDENT AS ENT_PAYEUR_NONRESIDENT")
                    ' Keys 17 and 18, and 152 below, map to a single space instead of a column
                    ' expression, so the key is present but selects nothing from ENT_PAYEUR.
                    p_objField.Add("17", " ")
                    p_objField.Add("18", " ")
                    p_objField.Add("19", "ENT_PAYEUR.NUM_TEL_TRAVAIL AS ENT_PAYEUR_NUM_TEL_TRAVAIL")
                    p_objField.Add("20", "ENT_PAYEUR.NUM_FAX AS ENT_PAYEUR_NUM_FAX")
                    p_objField.Add("21", "ENT_PAYEUR.EMAILGESCO AS ENT_PAYEUR_EMAILGESCO")
                    p_objField.Add("22", "{fn rtrim(AG_PAYEUR.CODEAGENCE)} AS AG_PAYEUR_CODEAGENCE")
                    ' This alias is TYPE_AUTRE_IDENT_PAYEUR rather than the AG_PAYEUR_ prefix the
                    ' other agency columns use; the payee side uses AG_PAYE_TYPE_AUTRE_IDENT.
                    p_objField.Add("23", "AG_PAYEUR.TYPE_AUTRE_IDENT AS TYPE_AUTRE_IDENT_PAYEUR")
                    p_objField.Add("24", "AG_PAYEUR.IDAGENCE_OTHER AS AG_PAYEUR_IDAGENCE_OTHER")
                    p_objField.Add("25", "{fn concat ({fn concat (AG_PAYEUR.ADRESSE1,AG_PAYEUR.ADRESSE2)},AG_PAYEUR.ADRESSE3)} AS AG_PAYEUR_ADDRESS")
                    p_objField.Add("26", "AG_PAYEUR.CODEPOSTAL AS AG_PAYEUR_CODEPOSTAL")
                    p_objField.Add("152", " ")
                    ' Key 27 holds the bank town for type "6", but here it reads
                    ' AG_PAYEUR.ADRESSE3, which is also the last part already joined into key 25.
                    p_objField.Add("27", "AG_PAYEUR.ADRESSE3 AS AG_PAYEUR_ADRESSE3")
                    p_objField.Add("155", "AG_PAYEUR.ETAT AS AG_PAYEUR_ETAT")
                    p_objField.Add("28", "{fn rtrim(AG_PAYEUR.CODEPAYS)} AS AG_PAYEUR_CODEPAYS")
                    p_objField.Add("29", "{fn rtrim(AG_PAYEUR.IDBIC)} AS AG_PAYEUR_IDBIC")
                    p_objField.Add("30", "CPTE_PAYEUR.FORMAT_COMPTE AS CPTE_PAYEUR_FORMAT_COMPTE")
                    ' On this path the payer's IBAN key is read as stored on the account; no
                    ' CALCULCLEIBAN call is made.
                    p_objField.Add("31", "CPTE_PAYEUR.IBAN_KEY AS CPTE_PAYEUR_IBAN_KEY")
                    p_objField.Add("32", "{fn rtrim(CPTE_PAYEUR.COMPTE)} AS CPTE_PAYEUR_COMPTE")
                    p_objField.Add("33", "{fn rtrim(CPTE_PAYEUR.DEVISE)} AS CPTE_PAYEUR_DEVISE")
                    p_objField.Add("34", "AG_PAYEUR.DOMICILIATION AS AG_PAYEUR_DOMICILIATION")
                    ' Key 172 holds the payer agency identifier and exists only on this non-"6"
                    ' path.
                    p_objField.Add("172", "AG_PAYEUR.IDAGENCE AS AG_PAYEUR_IDAGENCE")
                End If
                ' Types "1" and "6" take the payee side from ENT_PAYE, AG_PAYE and CPTE_PAYE. All
                ' other transfer types take it from BENEF, with keys 38–63 laid out the same way
                ' as on the payer side.
                If String.Compare(p_strTransType, "1") = 0 OrElse String.Compare(p_strTransType, "6") = 0 Then
                    ' Types "1" and "6" put VIR.PAYE under 228. Other types put BENEF.BENEF_LABEL
                    ' there and move the name to key 37.
                    p_objField.Add("228", "VIR.PAYE")
                    p_objField.Add("38", "ENT_PAYE.ID_ENTREPRISE AS ENT_PAYE_ID_ENTREPRISE")
                    p_objField.Add("39", "ENT_PAYE.TYPE_AUTRE_IDENT AS ENT_PAYE_TYPE_AUTRE_IDENT")
                    p_objField.Add("40", "ENT_PAYE.ID_ENTREPRISE_OTHE AS ENT_PAYE_ID_ENTREPRISE_OTHE")
                    p_objField.Add("41", "{fn concat (ENT_PAYE.ADRESSE1, ENT_PAYE.ADRESSE2)} AS ENT_PAYE_ADRESSE")
                    p_objField.Add("42", "ENT_PAYE.CODE_POSTAL AS ENT_PAYE_CODE_POSTAL")
                    p_objField.Add("156", "ENT_PAYE.REGION AS ENT_PAYE_REGION")
                    p_objField.Add("43", "ENT_PAYE.VILLE AS ENT_PAYE_VILLE")
                    p_objField.Add("157", "ENT_PAYE.ETAT AS ENT_PAYE_ETAT")
                    p_objField.Add("44", "{fn rtrim(ENT_PAYE.CODEPAYS)} AS ENT_PAYE_CODEPAYS")
                    p_objField.Add("45", "ENT_PAYE.NONRESIDENT AS ENT_PAYE_NONRESIDENT")
                    ' Keys 46, 47 and 158 map to a single space, like 17, 18 and 152 on the payer
                    ' side.
                    p_objField.Add("46", " ")
                    p_objField.Add("47", " ")
                    p_objField.Add("48", "ENT_PAYE.NUM_TEL_TRAVAIL AS ENT_PAYE_NUM_TEL_TRAVAIL")
                    p_objField.Add("49", "ENT_PAYE.NUM_FAX AS ENT_PAYE_NUM_FAX")
                    p_objField.Add("50", "ENT_PAYE.EMAILGESCO AS ENT_PAYE_EMAILGESCO")
                    p_objField.Add("51", "{fn rtrim(AG_PAYE.CODEAGENCE)} AS AG_PAYE_CODEAGENCE")
                    p_objField.Add("52", "AG_PAYE.TYPE_AUTRE_IDENT AS AG_PAYE_TYPE_AUTRE_IDENT")
                    p_objField.Add("53", "AG_PAYE.IDAGENCE_OTHER AS AG_PAYE_IDAGENCE_OTHER")
                    ' Unlike AG_PAYEUR at key 25, the payee agency address joins only two lines;
                    ' ADRESSE3 goes separately to key 56.
                    p_objField.Add("54", "{fn concat (AG_PAYE.ADRESSE1,AG_PAYE.ADRESSE2)} AS AG_PAYE_ADDRESS")
                    p_objField.Add("55", "AG_PAYE.CODEPOSTAL AS AG_PAYE_CODEPOSTAL")
                    p_objField.Add("158", " ")
                    p_objField.Add("56", "AG_PAYE.ADRESSE3 AS AG_PAYE_ADRESSE3")
                    p_objField.Add("159", "AG_PAYE.ETAT AS AG_PAYE_ETAT")
                    p_objField.Add("57", "{fn rtrim(AG_PAYE.CODEPAYS)} AS AG_PAYE_CODEPAYS")
                    p_objField.Add("58", "{fn rtrim(AG_PAYE.IDBIC)} AS AG_PAYE_IDBIC")
                    p_objField.Add("59", "CPTE_PAYE.FORMAT_COMPTE AS CPTE_PAYE_FORMAT_COMPTE")
                    p_objField.Add("60", "CPTE_PAYE.IBAN_KEY AS CPTE_PAYE_IBAN_KEY")
                    p_objField.Add("61", "{fn rtrim(CPTE_PAYE.COMPTE)} AS CPTE_PAYE_COMPTE")
                    p_objField.Add("62", "{fn rtrim(CPTE_PAYE.DEVISE)} AS CPTE_PAYE_DEVISE")
                    p_objField.Add("63", "AG_PAYE.DOMICILIATION AS AG_PAYE_DOMICILIATION")
                    ' Key 173, the payee agency identifier, exists only for types "1" and "6".
                    p_objField.Add("173", "AG_PAYE.IDAGENCE AS AG_PAYE_IDAGENCE")
                Else
                    ' Key 37 is the name column: VIR.BENEF_NAME for type "5" and VIR.PAYE for the
                    ' remaining types. Types "1" and "6" get no key 37.
                    If String.Compare(p_strTransType, "5") = 0 Then
                        ' Type "5" exports VIR.BENEF_NAME under 37, while types such as "2" or "3"
                        ' export VIR.PAYE. An unmatched code such as "X" also reaches this arm and
                        ' takes VIR.PAYE.
                        p_objField.Add("37", "VIR.BENEF_NAME")
                    Else
                        p_objField.Add("37", "VIR.PAYE")
                    End If
                    '----- Compte benef ---
                    p_objField.Add("228", "BENEF.BENEF_LABEL")
                    p_objField.Add("38", "BENEF.ID_NATIONAL")
                    p_objField.Add("39", "BENEF.BENEF_ID_OTHER_TYPE")
                    p_objField.Add("40", "BENEF.BENEF_ID_OTHER")
                    p_objField.Add("41", "BENEF.BENEF_ADDRESS")
                    p_objField.Add("42", "BENEF.BENEF_POST_CODE")
                    p_objField.Add("156", "BENEF.BENEF_CODE_PROV")
                    p_objField.Add("43", "BENEF.BENEF_TOWN")
                    p_objField.Add("157", "BENEF.BENEF_STATE")
                    p_objField.Add("44", "BENEF.BENEF_COUNTRY")
                    p_objField.Add("45", "BENEF.BENEF_NON_RESIDENT")
                    p_objField.Add("46", "BENEF.BENEF_INTERLOCUTEUR")
                    p_objField.Add("47", "BENEF.BENEF_SERVICE")
                    p_objField.Add("48", "BENEF.BENEF_TELEPHONE")
                    p_objField.Add("49", "BENEF.BENEF_FAX")
                    p_objField.Add("50", "BENEF.BENEF_EMAIL")
                    p_objField.Add("51", "BENEF.BENEF_BANK_NAME")
                    p_objField.Add("52", "BENEF.BANK_ID_OTHER_TYPE")
                    p_objField.Add("53", "BENEF.BANK_ID_OTHER")
                    p_objField.Add("54", "BENEF.BENEF_BANK_ADDRESS")
                    p_objField.Add("55", "BENEF.BENEF_BANK_POST_CO")
                    p_objField.Add("158", "BENEF.BANK_CODE_PROV")
                    p_objField.Add("56", "BENEF.BENEF_BANK_TOWN")
                    p_objField.Add("159", "BENEF.BANK_STATE")
                    p_objField.Add("57", "BENEF.BENEF_BANK_COUNTRY")
                    p_objField.Add("58", "BENEF.BENEF_BIC_CODE")
                    ' On the payee side BENEF_BIC_CODE1 takes key 241.
                    p_objField.Add("241", "BENEF.BENEF_BIC_CODE1")
                    ' POSTAL_ACCOUNT (162) here and BONIF_CURRENCY (161) further down are added
                    ' for type "2" only.
                    If String.Compare(p_strTransType, "2") = 0 Then
                        p_objField.Add("162", "BENEF.POSTAL_ACCOUNT")
                    End If
                    p_objField.Add("59", "BENEF.BENEF_RIB_TYPE")
                    If Dsn_FiType = 1 Then
                        ' The payee IBAN key uses the same country list and four-character BIC
                        ' rule as key 31 on the type "6" payer side and key 221 for beneficiary
                        ' records.
                        p_objField.Add("60", "dbo.CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN len(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                    Else
                        p_objField.Add("60", "CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY,CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN length(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END) AS BENEF_IBANKEY")
                    End If
                    p_objField.Add("61", "BENEF.BENEF_RIB")
                    p_objField.Add("62", "BENEF.DEVISE_ACCT")
                    p_objField.Add("63", "BENEF.DOM_ACCT")
                End If
                ' From here to the end of the branch, every key is added for all transfer types,
                ' unmatched codes included.
                p_objField.Add("65", "VIR.INT_BANK_BIC_CODE")
                p_objField.Add("66", "VIR.COORDONES")
                p_objField.Add("67", "VIR.BANK_INTER_COUNTRY_CODE")
                p_objField.Add("68", "VIR.REFERENCE")
                p_objField.Add("69", "VIR.AMOUNT")
                p_objField.Add("70", "VIR.CURRENCY_AMOUNT")
                p_objField.Add("71", "VIR.MONTANTENDEVT")
                If Dsn_FiType = 1 Then
                    ' Transfer dates use style 103, '%d/%m/%Y' or 'DD/MM/YYYY', all day-first,
                    ' unlike the month-first mandate dates above. Here 3 gets the DATE_FORMAT
                    ' form, and every value other than 1 and 3 gets TO_CHAR.
                    p_objField.Add("72", "convert(varchar,VIR.OP_DATE,103) AS OP_DATE")
                ElseIf Dsn_FiType = 3 Then
                    ' With %d first, day 3 of month 7 becomes 03/07 and the year, the reverse of
                    ' the month-first mandate text, so one parse pattern can't serve both
                    ' families.
                    p_objField.Add("72", "DATE_FORMAT(VIR.OP_DATE, '%d/%m/%Y') AS OP_DATE")
                Else
                    p_objField.Add("72", "TO_CHAR(VIR.OP_DATE, 'DD/MM/YYYY') AS OP_DATE")
                End If
                If Dsn_FiType = 1 Then
                    ' VAL_DATE uses the same day-first form per dialect as OP_DATE.
                    p_objField.Add("230", "convert(varchar,VIR.VAL_DATE,103) AS VAL_DATE")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("230", "DATE_FORMAT(VIR.VAL_DATE, '%d/%m/%Y') AS VAL_DATE")
                Else
                    p_objField.Add("230", "TO_CHAR(VIR.VAL_DATE, 'DD/MM/YYYY') AS VAL_DATE")
                End If
                p_objField.Add("73", "VIR.FINALITY")
                p_objField.Add("174", "VIR.FIRSTPRESENTATIONDAY")
                p_objField.Add("74", "VIR.MOTIF")
                p_objField.Add("75", "VIR.IMP_FRAIS")
                p_objField.Add("76", "VIR.FRAIS_ACCOUNT")
                p_objField.Add("77", "VIR.REG_MODE")
                p_objField.Add("78", "VIR.BENEF_LETCHQ")
                p_objField.Add("79", "VIR.ACHAT_PREALABLE")
                p_objField.Add("80", "VIR.REF_CONTRACTCHANGE")
                If Dsn_FiType = 1 Then
                    ' DATE_ACHAT follows the same day-first rule.
                    p_objField.Add("81", "convert(varchar,VIR.DATE_ACHAT,103) AS DATE_ACHAT")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("81", "DATE_FORMAT(VIR.DATE_ACHAT, '%d/%m/%Y') AS DATE_ACHAT")
                Else
                    p_objField.Add("81", "TO_CHAR(VIR.DATE_ACHAT, 'DD/MM/YYYY') AS DATE_ACHAT")
                End If
                p_objField.Add("82", "VIR.TAUX_CHANGE")
                p_objField.Add("83", "VIR.NBR_FACTURE")
                p_objField.Add("84", "VIR.INVOICEREF")
                If Dsn_FiType = 1 Then
                    ' INVOICEDATE follows the same day-first rule.
                    p_objField.Add("85", "convert(varchar,VIR.INVOICEDATE,103) AS INVOICEDATE")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("85", "DATE_FORMAT(VIR.INVOICEDATE, '%d/%m/%Y') AS INVOICEDATE")
                Else
                    p_objField.Add("85", "TO_CHAR(VIR.INVOICEDATE, 'DD/MM/YYYY') AS INVOICEDATE")
                End If
                ' AMOUNTPAID, ORIGINAMOUNT and DISCOUNTAMOUNT are raw; no difference is computed
                ' from them, unlike GAP at key 144.
                p_objField.Add("86", "VIR.AMOUNTPAID")
                p_objField.Add("87", "VIR.ORIGINAMOUNT")
                p_objField.Add("88", "VIR.DISCOUNTAMOUNT")
                p_objField.Add("234", "VIR.INVOICEDETAIL")
                ' Keys 89 and 90 map to a single space, not to a column.
                p_objField.Add("89", " ")
                p_objField.Add("90", " ")
                If String.Compare(p_strTransType, "2") = 0 Then
                    p_objField.Add("161", "VIR.BONIF_CURRENCY")
                End If
                ' Keys 91 to 96 export the six ALERTBENEF columns raw, in column order.
                p_objField.Add("91", "VIR.ALERTBENEF")
                p_objField.Add("92", "VIR.ALERTBENEFMODE")
                p_objField.Add("93", "VIR.ALERTBENEFWITH")
                p_objField.Add("94", "VIR.ALERTBENEFBQ")
                p_objField.Add("95", "VIR.ALERTBENEFBQMODE")
                p_objField.Add("96", "VIR.ALERTBENEFBQWITH")
                p_objField.Add("97", "VIR.REGCONTRAT")
                p_objField.Add("98", "VIR.REGEXCLUSIF")
                p_objField.Add("99", "VIR.IDNECBENEF")
                p_objField.Add("100", "VIR.REGINCONTRAT")
                p_objField.Add("101", "VIR.PAYACOMPENS")
                p_objField.Add("102", "VIR.EXECPRIORIT")
                p_objField.Add("103", "VIR.EXECRTGS")
                p_objField.Add("104", "VIR.INSTBILAT")
                p_objField.Add("105", "VIR.INDIC_PAIEMENT")
                p_objField.Add("106", "VIR.ACTION_PAIEMENT")
                p_objField.Add("107", "VIR.INDEX_VCC")
                p_objField.Add("108", "VIR.MARGE")
                p_objField.Add("109", "VIR.TEXTELIBRE AS FINAN_TXT")
                ' One key can expand to several select items: 110 yields MOTIF_ECO1 through
                ' MOTIF_ECO12, and 111 and 112 likewise give twelve columns each. Code that
                ' assumes one column per key is off by eleven for each of these keys. MOTIF_ECO1
                ' falls back to ECO_MOTIF when it is null or empty.
                p_objField.Add("110", "CASE WHEN VIR.MOTIF_ECO1 is null or VIR.MOTIF_ECO1='' THEN VIR.ECO_MOTIF ELSE VIR.MOTIF_ECO1 END AS MOTIF_ECO1,VIR.MOTIF_ECO2,VIR.MOTIF_ECO3,VIR.MOTIF_ECO4,VIR.MOTIF_ECO5,VIR.MOTIF_ECO6,VIR.MOTIF_ECO7,VIR.MOTIF_ECO8,VIR.MOTIF_ECO9,VIR.MOTIF_ECO10,VIR.MOTIF_ECO11,VIR.MOTIF_ECO12")
                ' Key 111 selects twelve raw columns with no aliases, so the result names are the
                ' column names AMOUNT1 to AMOUNT12.
                p_objField.Add("111", "VIR.AMOUNT1,VIR.AMOUNT2,VIR.AMOUNT3,VIR.AMOUNT4,VIR.AMOUNT5,VIR.AMOUNT6,VIR.AMOUNT7,VIR.AMOUNT8,VIR.AMOUNT9,VIR.AMOUNT10,VIR.AMOUNT11,VIR.AMOUNT12")
                If Dsn_FiType = 1 Then
                    ' Each of the twelve formatted dates keeps its name, DATE1 to DATE12, through
                    ' its alias, so the names match in every dialect.
                    p_objField.Add("112", "convert(varchar,VIR.DATE1,103) AS DATE1,convert(varchar,VIR.DATE2,103) AS DATE2,convert(varchar,VIR.DATE3,103) AS DATE3,convert(varchar,VIR.DATE4,103) AS DATE4,convert(varchar,VIR.DATE5,103) AS DATE5,convert(varchar,VIR.DATE6,103) AS DATE6,convert(varchar,VIR.DATE7,103) AS DATE7,convert(varchar,VIR.DATE8,103) AS DATE8,convert(varchar,VIR.DATE9,103) AS DATE9,convert(varchar,VIR.DATE10,103) AS DATE10,convert(varchar,VIR.DATE11,103) AS DATE11,convert(varchar,VIR.DATE12,103) AS DATE12")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("112", "DATE_FORMAT(VIR.DATE1, '%d/%m/%Y') AS DATE1,DATE_FORMAT(VIR.DATE2, '%d/%m/%Y') AS DATE2,DATE_FORMAT(VIR.DATE3, '%d/%m/%Y') AS DATE3,DATE_FORMAT(VIR.DATE4, '%d/%m/%Y') AS DATE4,DATE_FORMAT(VIR.DATE5, '%d/%m/%Y') AS DATE5,DATE_FORMAT(VIR.DATE6, '%d/%m/%Y') AS DATE6,DATE_FORMAT(VIR.DATE7, '%d/%m/%Y') AS DATE7,DATE_FORMAT(VIR.DATE8, '%d/%m/%Y') AS DATE8,DATE_FORMAT(VIR.DATE9, '%d/%m/%Y') AS DATE9,DATE_FORMAT(VIR.DATE10, '%d/%m/%Y') AS DATE10,DATE_FORMAT(VIR.DATE11, '%d/%m/%Y') AS DATE11,DATE_FORMAT(VIR.DATE12, '%d/%m/%Y') AS DATE12")
                Else
                    p_objField.Add("112", "TO_CHAR(VIR.DATE1, 'DD/MM/YYYY') AS DATE1,TO_CHAR(VIR.DATE2, 'DD/MM/YYYY') AS DATE2,TO_CHAR(VIR.DATE3, 'DD/MM/YYYY') AS DATE3,TO_CHAR(VIR.DATE4, 'DD/MM/YYYY') AS DATE4,TO_CHAR(VIR.DATE5, 'DD/MM/YYYY') AS DATE5,TO_CHAR(VIR.DATE6, 'DD/MM/YYYY') AS DATE6,TO_CHAR(VIR.DATE7, 'DD/MM/YYYY') AS DATE7,TO_CHAR(VIR.DATE8, 'DD/MM/YYYY') AS DATE8,TO_CHAR(VIR.DATE9, 'DD/MM/YYYY') AS DATE9,TO_CHAR(VIR.DATE10, 'DD/MM/YYYY') AS DATE10,TO_CHAR(VIR.DATE11, 'DD/MM/YYYY') AS DATE11,TO_CHAR(VIR.DATE12, 'DD/MM/YYYY') AS DATE12")
                End If
                ' COUNTRY and the three LZB identifiers at 114 to 116 are exported raw.
                p_objField.Add("113", "VIR.COUNTRY")
                p_objField.Add("114", "VIR.ID_LZB")
                p_objField.Add("115", "VIR.BRANCH_ID_LZB")
                p_objField.Add("116", "VIR.PAYOR_ID_LZB")
                p_objField.Add("117", "VIR.BUY_TEXT")
                p_objField.Add("118", "VIR.BUY_CODE")
                p_objField.Add("119", "VIR.BUY_COUNTRY_CODE")
                p_objField.Add("120", "VIR.BUY_AMOUNT")
                p_objField.Add("121", "VIR.SELL_TEXT")
                p_objField.Add("122", "VIR.SELL_CODE")
                p_objField.Add("123", "VIR.SELL_COUNTRY_CODE")
                p_objField.Add("124", "VIR.SELL_AMOUNT")
                ' SELL_PLACE takes key 160, outside the 117 to 125 run used by the other buy and
                ' sell fields.
                p_objField.Add("160", "VIR.SELL_PLACE")
                p_objField.Add("125", "VIR.STOCKING_PLACE")
                If Dsn_FiType = 1 Then
                    ' EXPIRATION_DATE follows the same day-first rule.
                    p_objField.Add("126", "convert(varchar,VIR.EXPIRATION_DATE,103) AS EXPIRATION_DATE")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("126", "DATE_FORMAT(VIR.EXPIRATION_DATE, '%d/%m/%Y') AS EXPIRATION_DATE")
                Else
                    p_objField.Add("126", "TO_CHAR(VIR.EXPIRATION_DATE, 'DD/MM/YYYY') AS EXPIRATION_DATE")
                End If
                p_objField.Add("127", "VIR.ACTION_TYPE")
                p_objField.Add("128", "VIR.ACTION_CODE")
                p_objField.Add("129", "VIR.CAPITAL_ORIG_COUNTRY")
                p_objField.Add("130", "VIR.CAPITAL_DEST_COUNTRY")
                p_objField.Add("131", "VIR.PRODUCT_CODE")
                p_objField.Add("132", "VIR.DNB_TRADING_TRANSIT_CODE")
                p_objField.Add("133", "VIR.DNB_RECORD_NUMBER_CODE")
                p_objField.Add("134", "VIR.DNB_GOODS_TRANSIT_CODE")
                p_objField.Add("135", "VIR.TEXTELIBRE AS DECLA_TXT")
                ' FACT_VIRCOM supplies keys 136 to 145, 231 to 233, 247, 248 and 185, so the
                ' transfer query must reach FACT_VIRCOM.
                p_objField.Add("136", "FACT_VIRCOM.TYPE")
                p_objField.Add("231", "FACT_VIRCOM.TYPE_XML")
                p_objField.Add("232", "FACT_VIRCOM.TYPEPAYE_XML")
                p_objField.Add("137", "FACT_VIRCOM.LIBELLE")
                p_objField.Add("138", "FACT_VIRCOM.SIGNE")
                p_objField.Add("139", "FACT_VIRCOM.REFINTERNE")
                p_objField.Add("140", "FACT_VIRCOM.REFBENEF")
                If Dsn_FiType = 1 Then
                    p_objField.Add("141", "convert(varchar,FACT_VIRCOM.DATESAIS,103) AS DATESAIS")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("141", "DATE_FORMAT(FACT_VIRCOM.DATESAIS, '%d/%m/%Y') AS DATESAIS")
                Else
                    p_objField.Add("141", "TO_CHAR(FACT_VIRCOM.DATESAIS, 'DD/MM/YYYY') AS DATESAIS")
                End If
                ' MONTANTPAYE and MONTANTFACTURE are exported raw and also feed GAP at key 144.
                p_objField.Add("142", "FACT_VIRCOM.MONTANTPAYE")
                p_objField.Add("143", "FACT_VIRCOM.MONTANTFACTURE")
                ' GAP is invoiced minus paid, e.g. 100.00 − 60.00 = 40.00; it is null when either
                ' amount is null.
                p_objField.Add("144", "(FACT_VIRCOM.MONTANTFACTURE - FACT_VIRCOM.MONTANTPAYE) AS GAP")
                p_objField.Add("145", "FACT_VIRCOM.JUSTIFICATION")
                p_objField.Add("233", "FACT_VIRCOM.ADD_INFO")
                p_objField.Add("247", "FACT_VIRCOM.NUMDOC")
                If Dsn_FiType = 1 Then
                    ' DATEECH follows the same day-first rule.
                    p_objField.Add("248", "convert(varchar,FACT_VIRCOM.DATEECH,103) AS DATEECH")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("248", "DATE_FORMAT(FACT_VIRCOM.DATEECH, '%d/%m/%Y') AS DATEECH")
                Else
                    p_objField.Add("248", "TO_CHAR(FACT_VIRCOM.DATEECH, 'DD/MM/YYYY') AS DATEECH")
                End If
                ' Keys 146 to 148 read REMISE, so the transfer query must reach the batch table as
                ' well.
                p_objField.Add("146", "REMISE.IDREMISE")
                p_objField.Add("147", "REMISE.LIB_REMISE")
                If Dsn_FiType = 1 Then
                    ' Only the date part of the batch creation time is exported, day-first; the
                    ' time of day is dropped.
                    p_objField.Add("148", "convert(varchar,REMISE.DATE_TIME_CREAT,103) AS DATE_TIME_CREAT")
                ElseIf Dsn_FiType = 3 Then
                    p_objField.Add("148", "DATE_FORMAT(REMISE.DATE_TIME_CREAT, '%d/%m/%Y') AS DATE_TIME_CREAT")
                Else
                    p_objField.Add("148", "TO_CHAR(REMISE.DATE_TIME_CREAT, 'DD/MM/YYYY') AS DATE_TIME_CREAT")
                End If
                ' TOTAL, REMI_CURRENCY and NUM repeat VIR.AMOUNT, VIR.CURRENCY_AMOUNT and
                ' VIR.IDTRSVIR under new aliases, so each key gets its own result column name.
                p_objField.Add("149", "VIR.AMOUNT AS TOTAL")
                p_objField.Add("150", "VIR.CURRENCY_AMOUNT AS REMI_CURRENCY")
                p_objField.Add("151", "VIR.IDTRSVIR AS NUM")
                p_objField.Add("163", "VIR.PRESENTATION_AGENCE")
                ' VIR.TEXTELIBRE is also selected as FINAN_TXT (109) and DECLA_TXT (135); the
                ' three aliases must stay distinct.
                p_objField.Add("169", "VIR.TEXTELIBRE AS TRANSFER_TXT")
                p_objField.Add("177", "VIR.REFERENCE_BENEF")
                p_objField.Add("170", "VIR.IMPAID_CODE")
                p_objField.Add("171", "VIR.IMPAID_REF")
                p_objField.Add("178", "VIR.PAYMENT_CCC")
                p_objField.Add("179", "VIR.GOODS_BUY")
                p_objField.Add("180", "VIR.NIF")
                p_objField.Add("181", "VIR.NOF")
                p_objField.Add("182", "VIR.ISIN")
                p_objField.Add("183", "VIR.SUBMISSIONCODE")
                p_objField.Add("184", "VIR.PAYMENTNUMBER")
                ' Key 185 reads FACT_VIRCOM's CURRENCY_AMOUNT, separate from VIR.CURRENCY_AMOUNT
                ' at keys 70 and 150.
                p_objField.Add("185", "FACT_VIRCOM.CURRENCY_AMOUNT")
                ' Keys 235 to 240 export the AVP_ columns; only the two address lines are
                ' combined.
                p_objField.Add("235", "VIR.AVP_REF")
                p_objField.Add("236", "VIR.AVP_MISD_TYPE")
                p_objField.Add("237", "VIR.AVP_MISD_TEXT")
                p_objField.Add("238", "VIR.AVP_MISD_NAME")
                ' The two address lines are joined with no separator.
                p_objField.Add("239", "{fn concat (VIR.AVP_MISD_ADDR1, VIR.AVP_MISD_ADDR2)} AS AVP_MISD_ADDR")
                p_objField.Add("240", "VIR.AVP_MISD_ISOPAYS")
                p_objField.Add("244", "VIR.DOCREF")
                p_objField.Add("245", "VIR.STATUS_TVA")
                p_objField.Add("246", "VIR.AMOUNT_TVA")
            End If
        Catch ex As Exception
            ' Any failure, including a duplicate key from Add, is raised as a COM exception with
            ' code [9003]. Only the first failure on this instance carries the stack trace,
            ' wrapped in an HTML comment; WriteStackTrace is set here and never cleared in this
            ' method, so later failures carry only the message.
            If Not Me.WriteStackTrace Then
                Me.WriteStackTrace = True
                ' If a second Add of key "3002" fails, the text raised is "[9003]", then the
                ' exception's message, then "<!--", the stack trace and "-->".
                Me.RaiseComException("[9003]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Me.RaiseComException("[9003]" & ex.Message)
            End If
        End Try
    End Sub
#End Region

End Class
