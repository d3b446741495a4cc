Imports COMMONPAY
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Globalization
Imports ADODB

''' <summary>
''' Serves one recurrence of payments or transfers at a time. It can render the recurrence's header
''' and due-date schedule as an XML fragment, change its amount and end date, and turn due dates
''' that have arrived into VIR transactions. The transaction step also writes each transaction's
''' status history. Every public method opens its own ADODB connection to Dsn_Fi and restricts rows
''' to an entity name.
''' </summary>
Public Class ImplRECURRENCE
    Inherits BASE

    ''' <summary>
    ''' Win32 call that returns the locale identifier of the calling thread. Each date formatting
    ''' branch in this class compares it with CLocaleId.CEnglish_United_States to choose month-first
    ''' or day-first output.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)>
    Private Shared Function GetThreadLocale() As Integer
    End Function

    ''' <summary>
    ''' Parses the text as a Long with the invariant culture and integer style, so surrounding
    ''' whitespace and a leading sign are accepted, then prints it back. For example " 0042 "
    ''' becomes "42". Text such as "12a", an empty string or a value beyond the Long range throws
    ''' before any query is sent, so only a plain integer reaches the SQL text.
    ''' </summary>
    Private Shared Function SqlInteger(ByVal p_strValue As String) As String
        Return Long.Parse(p_strValue, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    '***************************************************************************************
    'NAME : ImplDisplayEcheancier
    'Description : Function to display schedule of recurrent payments and transfers
    'IN : 	p_strIdRec     (string) 	-> ID of the recurrence
    '		p_strVirType	(string)			-> type of transaction	
    'RETURN : 	string containing XML
    '***************************************************************************************
    Public Function ImplDisplayEcheancier (ByVal p_strIdRec as String, ByVal p_strVirType as String) as String
        ' Builds the result in this buffer: header elements first, then an <lstech> list of stored
        ' due dates, then projected future dates. If no recurrence matches, the buffer stays empty
        ' and the method returns "".
        Dim l_sbStringBuilder as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_oConnection as ADODB.Connection = new ADODB.ConnectionClass()
        Dim l_oCmd as ADODB.Command = new ADODB.Command()
        Dim l_rs as ADODB.Recordset = Nothing
        Dim l_sbSqlQuery as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_strRank as String = Nothing
        ' Ends up holding the last stored due date. It seeds the projection of future dates, and
        ' MinValue means no due date was stored.
        Dim l_strDateEcheance as Date = DateTime.MinValue
        ' Stays MinValue when REC_END_DATE is null, and that value selects the open-ended
        ' projection of 50 dates.
        Dim l_strDateEnd as Date = DateTime.MinValue
        Dim l_objArrayEcheance as System.Array
        Dim l_strTypeRec as String = Nothing
        Dim l_strIntervalRec as String = Nothing

        ImplDisplayEcheancier = "" 
        Try
           'create a command and open a connection
           InitCommand( l_oCmd, True) 
           ' The cursor location is set before Open so it applies to the recordsets this
           ' connection returns.
           l_oConnection.CursorLocation = CursorLocationEnum.adUseClient 
      		' An Options value of -1 is ADO's unspecified option, which opens the connection
      		' synchronously.
      		l_oConnection.Open(Dsn_Fi,"","",-1) 

           'initialize connection parameters ie date format...
           InitConnection (l_oConnection) 
           ' The command is bound to the connection only after InitConnection has applied its
           ' settings, so every query here runs with them.
           l_oCmd.ActiveConnection = l_oConnection 

           ' The header query joins the recurrence to the paying entity, matched on its trimmed
           ' VPNAME against PAYE, and to its beneficiary, matched on name and VPNAME. The LEFT
           ' OUTER JOIN to MANDAT keeps recurrences that have no mandate, with MDTREF and IDCREAN
           ' returned as null.
           l_sbSqlQuery.Append("SELECT ENTITE.NOM,VIR_RECCUR.ACCT_FROM,VIR_RECCUR.BENEF_NAME,BENEF.BENEF_LABEL,BENEF.BENEF_RIB,MANDAT.REFERENCE AS MDTREF,MANDAT.IDCREAN,VIR_RECCUR.REFERENCE,VIR_RECCUR.AMOUNT,VIR_RECCUR.CURRENCY_AMOUNT,VIR_RECCUR.REC_TYPE,VIR_RECCUR.REC_INTERVAL,VIR_RECCUR.REC_START_DATE,VIR_RECCUR.REC_END_DATE,VIR_RECCUR.STOPVIR FROM ENTITE,BENEF,VIR_RECCUR")
l_sbSqlQuery.Append(" LEFT OUTER JOIN MANDAT ON MANDAT.IDMANDAT = VIR_RECCUR.IDMANDAT")
           ' The ODBC rtrim escape strips trailing blanks from ENTITE.VPNAME so a space-padded
           ' value still equals PAYE.
           l_sbSqlQuery.Append(" WHERE {fn rtrim(ENTITE.VPNAME)} = VIR_RECCUR.PAYE")
           l_sbSqlQuery.Append(" AND VIR_RECCUR.BENEF_NAME = BENEF.BENEF_NAME And VIR_RECCUR.VPNAME = BENEF.VPNAME ")
           l_sbSqlQuery.Append(" AND VIR_RECCUR.VIR_TYPE=")
           ' Both numeric inputs pass through SqlInteger, so a non-integer type or id throws
           ' before execution and is reported under code [16000].
           l_sbSqlQuery.Append(SqlInteger(p_strVirType))
           l_sbSqlQuery.Append(" AND VIR_RECCUR.IDTRSVIRRECCUR=")
           l_sbSqlQuery.Append(SqlInteger(p_strIdRec))
           l_sbSqlQuery.Append(" AND VIR_RECCUR.VPNAME='")
           l_sbSqlQuery.Append(Entity_Name)
           l_sbSqlQuery.Append("'")

           l_oCmd.CommandText = l_sbSqlQuery.ToString() 
	' CommandText already holds its own string, so the builder can be emptied here and reused for
	' the schedule query.
	l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)

	l_rs = l_oCmd.Execute() 

           ' Output is produced only when the header row exists. Otherwise the method returns an
           ' empty string and no <lstech> element.
           If not l_rs.EOF then
		' CDATA sections let names and labels that contain < or & pass through without breaking
		' the XML.
		l_sbStringBuilder.Append("<paye><![CDATA[")
		l_sbStringBuilder.Append(l_rs.Fields("NOM").Value.ToString())
              l_sbStringBuilder.Append("]]></paye>")
		l_sbStringBuilder.Append("<cptecre><![CDATA[")
		l_sbStringBuilder.Append(l_rs.Fields("ACCT_FROM").Value.ToString())
              l_sbStringBuilder.Append("]]></cptecre>")
		l_sbStringBuilder.Append("<payeur><![CDATA[")
		l_sbStringBuilder.Append(l_rs.Fields("BENEF_NAME").Value.ToString())
		' Beneficiary name and label are joined with " - ", for example "ACME - Rent".
		l_sbStringBuilder.Append(" - ")
		l_sbStringBuilder.Append(l_rs.Fields("BENEF_LABEL").Value.ToString())
              l_sbStringBuilder.Append("]]></payeur>")
		l_sbStringBuilder.Append("<cptedeb><![CDATA[")
		l_sbStringBuilder.Append(l_rs.Fields("BENEF_RIB").Value.ToString())
		l_sbStringBuilder.Append("]]></cptedeb>")
		l_sbStringBuilder.Append("<mdt><![CDATA[")
		' When no mandate is joined, both fields are DBNull, whose ToString is empty, so the
		' element holds just " - ".
		l_sbStringBuilder.Append(l_rs.Fields("MDTREF").Value.ToString())
		l_sbStringBuilder.Append(" - ")
		l_sbStringBuilder.Append(l_rs.Fields("IDCREAN").Value.ToString())
		l_sbStringBuilder.Append("]]></mdt>")
              l_sbStringBuilder.Append("<ref><![CDATA[")
		l_sbStringBuilder.Append(l_rs.Fields("REFERENCE").Value.ToString())
              l_sbStringBuilder.Append("]]></ref>")
              l_sbStringBuilder.Append("<amount><![CDATA[")
              ' The amount is rounded to 3 decimals before FormatISOAmount applies the currency's
              ' formatting. For example 1234.5678 becomes 1234.568.
              l_sbStringBuilder.Append(FormatISOAmount(l_rs.Fields("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(l_rs.Fields("AMOUNT").Value.ToString()),3)))
              l_sbStringBuilder.Append("]]></amount>")
              l_sbStringBuilder.Append("<dev>")
              l_sbStringBuilder.Append(l_rs.Fields("CURRENCY_AMOUNT").Value.ToString())
              l_sbStringBuilder.Append("</dev>")
      ' Kept for the projection at the end. NextDateEcheance steps by months for "2", weeks for
      ' "3" and days for "4".
      l_strTypeRec = l_rs.Fields("REC_TYPE").Value.ToString()
              'Write in buffer
              l_sbStringBuilder.Append("<typerec>")
              l_sbStringBuilder.Append(l_rs.Fields("REC_TYPE").Value.ToString())
              l_sbStringBuilder.Append("</typerec>")

              ' Number of units per step, passed to NextDateEcheance together with REC_TYPE.
              l_strIntervalRec = l_rs.Fields("REC_INTERVAL").Value.ToString()
              l_sbStringBuilder.Append("<inrec>")
              l_sbStringBuilder.Append(l_rs.Fields("REC_INTERVAL").Value.ToString())
              l_sbStringBuilder.Append("</inrec>")

              'Write in buffer
              l_sbStringBuilder.Append("<datedeb>")
              ' An English (United States) thread locale gets MM/dd/yyyy and every other locale
              ' gets dd/MM/yyyy. Day 5 of month 3 therefore prints as 03/05/... or 05/03/....
              if GetThreadLocale() = CLocaleId.CEnglish_United_States then
		   l_sbStringBuilder.Append(CDate(l_rs.Fields("REC_START_DATE").Value).ToString("MM/dd/yyyy"))
              else
		   l_sbStringBuilder.Append(CDate(l_rs.Fields("REC_START_DATE").Value).ToString("dd/MM/yyyy"))
              end if
              l_sbStringBuilder.Append("</datedeb>")
              'Write in buffer
              l_sbStringBuilder.Append("<dateend>")
              ' A null end date leaves <dateend> empty and l_strDateEnd at MinValue, which later
              ' selects the 50-row projection.
              if l_rs.Fields("REC_END_DATE").Value IsNot System.DBNull.Value then
			l_strDateEnd = CDate(l_rs.Fields("REC_END_DATE").Value)
               if GetThreadLocale() = CLocaleId.CEnglish_United_States then
                  l_sbStringBuilder.Append(l_strDateEnd.ToString("MM/dd/yyyy"))
               else
                  l_sbStringBuilder.Append(l_strDateEnd.ToString("dd/MM/yyyy"))
               end if
              end if
              l_sbStringBuilder.Append("</dateend>")

              l_sbStringBuilder.Append("<s>")
              ' STOPVIR drives the other methods: 0 lets ImplCreateVirFromRec generate
              ' transactions, 1 is the only state ImplMdfVirRec updates, and 2 is written when the
              ' end date is reached.
              l_sbStringBuilder.Append(l_rs.Fields("STOPVIR").Value.ToString())
              l_sbStringBuilder.Append("</s>")

              ' The header recordset is closed before the same command runs the schedule query.
              l_rs.Close()
		l_rs = Nothing

		'Content of ECHEANCIER
              l_sbSqlQuery.Append("SELECT ECHEANCE.RANK,ECHEANCE.DATE_ECHEANCE,ECHEANCE.STATUS,VIR.IDTRSVIR,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,VIR.STATUS FROM ECHEANCE LEFT OUTER JOIN VIR ON VIR.IDTRSVIR = ECHEANCE.IDTRSVIR WHERE ECHEANCE.IDTRSVIRRECCUR = ")
              l_sbSqlQuery.Append(SqlInteger(p_strIdRec))
              l_sbSqlQuery.Append(" AND ECHEANCE.VPNAME = '")
              l_sbSqlQuery.Append(Entity_Name)
              l_sbSqlQuery.Append("' ORDER BY RANK ASC")

              l_oCmd.CommandText = l_sbSqlQuery.ToString()
              l_rs = l_oCmd.Execute()
              ' Opened here and closed after the projection, so stored and projected rows share
              ' one list.
              l_sbStringBuilder.Append("<lstech>")
              'Write in buffer
              If not l_rs.EOF then
			Dim l_lngRows as Integer
	                   ' GetRows returns a two-dimensional array indexed by (field, row), so
	                   ' GetLength(1) is the row count. With the data copied out, the recordset
	                   ' can be closed before the loop.
	                   l_objArrayEcheance = l_rs.GetRows()
		            l_rs.Close() 
             l_rs = Nothing
             For l_lngRows = 0 To l_objArrayEcheance.GetLength(1)-1
             	   ' Because rows come in ascending rank, l_strRank ends at the highest stored
             	   ' rank and l_strDateEcheance at its date. The projection continues from both.
             	   l_strRank = l_objArrayEcheance.GetValue(0,l_lngRows).ToString()
            		   l_sbStringBuilder.Append("<row><r>")
                 l_sbStringBuilder.Append(l_objArrayEcheance.GetValue(0,l_lngRows).ToString())
            		   l_sbStringBuilder.Append("</r>")
             l_sbStringBuilder.Append("<d>")
                 l_strDateEcheance = CDate(l_objArrayEcheance.GetValue(1,l_lngRows))
                 if GetThreadLocale() = CLocaleId.CEnglish_United_States then
                 	l_sbStringBuilder.Append(l_strDateEcheance.ToString("MM/dd/yyyy"))
                 else
                 	l_sbStringBuilder.Append(l_strDateEcheance.ToString("dd/MM/yyyy"))
                 end if
             l_sbStringBuilder.Append("</d>")
               		l_sbStringBuilder.Append("<vir>")
               		l_sbStringBuilder.Append("<i>")
                 ' For a due date with no transaction the VIR columns are DBNull, so the id,
                 ' currency and status elements come out empty.
                 l_sbStringBuilder.Append(l_objArrayEcheance.GetValue(3,l_lngRows).ToString())
               		l_sbStringBuilder.Append("</i>")
               		l_sbStringBuilder.Append("<a>")
               		l_sbStringBuilder.Append(FormatISOAmount(l_objArrayEcheance.GetValue(5,l_lngRows).ToString(), Math.Round(AmountToDbl(l_objArrayEcheance.GetValue(4,l_lngRows).ToString()),3)))
               		l_sbStringBuilder.Append("</a>")
               		l_sbStringBuilder.Append("<d>")
                 	' OP_DATE is formatted only when a transaction exists. Otherwise the inner <d>
                 	' stays empty.
                 	if l_objArrayEcheance.GetValue(6,l_lngRows) IsNot System.DBNull.Value then
                if GetThreadLocale() = CLocaleId.CEnglish_United_States then
                    	l_sbStringBuilder.Append(CDate(l_objArrayEcheance.GetValue(6,l_lngRows)).ToString("MM/dd/yyyy"))
                 	else
                    	l_sbStringBuilder.Append(CDate(l_objArrayEcheance.GetValue(6,l_lngRows)).ToString("dd/MM/yyyy"))
             	   end if
                	end if
               		l_sbStringBuilder.Append("</d>")
               		l_sbStringBuilder.Append("<c>")
               		l_sbStringBuilder.Append(l_objArrayEcheance.GetValue(5,l_lngRows).ToString())
               		l_sbStringBuilder.Append("</c>")
               		l_sbStringBuilder.Append("<s>")
               		l_sbStringBuilder.Append(l_objArrayEcheance.GetValue(7,l_lngRows).ToString())
               		l_sbStringBuilder.Append("</s>")
               		l_sbStringBuilder.Append("</vir>")
             'Write in buffer
            		   l_sbStringBuilder.Append("<s>")
               		l_sbStringBuilder.Append(l_objArrayEcheance.GetValue(2,l_lngRows).ToString())
               		l_sbStringBuilder.Append("</s></row>")

           		Next
               'get every future date of echeance if type repet <> 1
              Else 
              	' With no stored due dates, l_strRank stays Nothing and l_strDateEcheance stays
              	' MinValue.
              	l_rs.Close() 
             l_rs = Nothing
           end if

           ' Only recurrence types 2, 3 and 4 get projected future rows. Any other type lists its
           ' stored rows only.
           If l_strTypeRec = "2" OrElse l_strTypeRec = "3" OrElse l_strTypeRec = "4" then
               ' With no end date, exactly 50 more rows are emitted, each with status 0 and no
               ' <vir> element. If the last stored rank is 3, the projected ranks run from 4 to
               ' 53, each date one step after the previous one.
               If l_strDateEnd = DateTime.MinValue then
                 	For l_intCount As Integer = 1 To 50 
                    ' The rank is kept as text and converted on each step. A Nothing rank converts
                    ' to 0 under VB rules.
                    l_strRank = CInt(l_strRank) + 1
                    l_sbStringBuilder.Append("<row><r>")
                    l_sbStringBuilder.Append(l_strRank)
                    l_sbStringBuilder.Append("</r>")
                    l_sbStringBuilder.Append("<d>")
    						   l_strDateEcheance = NextDateEcheance(l_strDateEcheance,l_strIntervalRec,l_strTypeRec)

    						   If GetThreadLocale() = CLocaleId.CEnglish_United_States then
                        l_sbStringBuilder.Append(l_strDateEcheance.ToString("MM/dd/yyyy"))
                     Else
                        l_sbStringBuilder.Append(l_strDateEcheance.ToString("dd/MM/yyyy"))
                     End If
                     l_sbStringBuilder.Append("</d>")
                     l_sbStringBuilder.Append("<s>0</s></row>")
                     Next
               ElseIf l_strDateEcheance <> DateTime.MinValue Then
                    l_strDateEcheance = NextDateEcheance(l_strDateEcheance,l_strIntervalRec,l_strTypeRec)
                    While l_strDateEcheance < l_strDateEnd 
                       l_strRank = CInt(l_strRank) + 1
                       l_sbStringBuilder.Append("<row><r>")
                       l_sbStringBuilder.Append(l_strRank)
                       l_sbStringBuilder.Append("</r>")
                       l_sbStringBuilder.Append("<d>")
                       If GetThreadLocale() = CLocaleId.CEnglish_United_States then
                          l_sbStringBuilder.Append(l_strDateEcheance.ToString("MM/dd/yyyy"))
                       Else
                          l_sbStringBuilder.Append(l_strDateEcheance.ToString("dd/MM/yyyy"))
                       End If
                       l_sbStringBuilder.Append("</d>")
                       l_sbStringBuilder.Append("<s>0</s></row>")
                       l_strDateEcheance = NextDateEcheance(l_strDateEcheance,l_strIntervalRec,l_strTypeRec)
                    End While
              Else
                 ' An end date with no stored due date to step from is reported as an
                 ' uninitialized schedule.
                 RaiseComException("ECHEANCE TABLE WAS NOT INITIALIZED")
              End If
           End If
           l_sbStringBuilder.Append("</lstech>")
       	else
           l_rs = Nothing
end if
           
' The command is released and the connection closed before the buffer is returned.
l_oCmd = Nothing
'Close connection
     l_oConnection.Close() 
     l_oConnection = Nothing 

     ImplDisplayEcheancier = l_sbStringBuilder.ToString() 

     ' Exit Try leaves the Try and still runs the Finally block.
     Exit Try
    Catch l_excError as Exception
        ' On failure FreeDbContext receives whatever is still open. The last argument is 0 here
        ' because this method starts no transaction, while ImplCreateVirFromRec passes its
        ' BeginTrans result.
        FreeDbContext(l_rs, l_oCmd, l_oConnection, 0) 
        ' WriteStackTrace is shared state that is set but never cleared here. Only the first
        ' handler that finds it false appends the stack trace inside an HTML comment, and later
        ' handlers send only the coded message.
        If not WriteStackTrace then
	WriteStackTrace = true
        	RaiseComException ("[16000]"&l_excError.Message &"<!--"&l_excError.StackTrace &"-->")
        Else
        	RaiseComException ("[16000]"&l_excError.Message)
        End If
    Finally
        ' Runs on success and failure alike and resets the locals.
        l_sbSqlQuery = Nothing
        l_strTypeRec = Nothing
        l_strIntervalRec = Nothing
        l_strRank = Nothing
        l_strDateEcheance = DateTime.MinValue
        l_strDateEnd = DateTime.MinValue
    End Try
End Function

    '***************************************************************************************
    'NAME : ImplMdfVirRec
    'Description : Function to modify amount and end date for a recurrence
    'IN : 	p_strIdRec     (string) 		-> ID of the recurrence
    '		  	p_strVirType		(string)			-> type of transaction	
    '			p_oValues			(REQUESTDATA)		-> value to update
    '***************************************************************************************
    Public Sub ImplMdfVirRec (ByVal p_strIdRec as String, ByVal p_strVirType as String, ByRef p_oValues as REQUESTDATA) 
        ' Rewrites AMOUNT and REC_END_DATE of one recurrence. The update applies only when the row
        ' has the given type, belongs to the entity and has STOPVIR=1. A recurrence in any other
        ' state matches no row and is left unchanged without an error.
        Dim l_oConnexion as ADODB.Connection = new ADODB.ConnectionClass()
    	Dim l_oCmd as ADODB.Command = new ADODB.Command()
        Dim l_sbSqlQuery as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_arrDate() as string = Nothing
  
        Try

           'Create connection
           InitCommand( l_oCmd, True) 
           l_oConnexion.CursorLocation = CursorLocationEnum.adUseClient 
           l_oConnexion.Open(Dsn_Fi,"","",-1) 
     
           'Initialize connection parameters : date format
           InitConnection (l_oConnexion) 
           l_oCmd.ActiveConnection = l_oConnexion 

           l_sbSqlQuery.Append("UPDATE VIR_RECCUR SET AMOUNT = ")
           ' p_oValues must hold an AMOUNT entry. AmountToSql renders it as the SQL number text.
           l_sbSqlQuery.Append(AmountToSql(p_oValues("AMOUNT").ToString()))
           l_sbSqlQuery.Append(",")

           ' A missing or empty END_DATE stores NULL, which makes the recurrence open-ended.
           ' ImplDisplayEcheancier then shows 50 projected dates for it.
           If p_oValues("END_DATE") is nothing OrElse string.IsNullOrEmpty(p_oValues("END_DATE").toString()) Then
              l_sbSqlQuery.Append(" REC_END_DATE = NULL")
           Else

              l_sbSqlQuery.Append("REC_END_DATE = {ts '")
              ' END_DATE is split on "/" and the first three parts must exist and be integers.
              ' Fewer parts or non-numeric text throw and are reported under [16002]. SqlInteger
              ' also strips leading zeros, for example "07" becomes "7", and the padding below
              ' restores them.
              l_arrDate = p_oValues("END_DATE").ToString().Split("/"c)
              For l_intPart As Integer = 0 To 2
                 l_arrDate(l_intPart) = SqlInteger(l_arrDate(l_intPart))
              Next
              ' The year is always the third part and is written unpadded. The thread locale
              ' decides whether the first part is the month (US English) or the day. Under a
              ' non-US locale, "7/3/Y" gives {ts 'Y-03-07 00:00:00'}.
              l_sbSqlQuery.Append(l_arrDate(2))
              l_sbSqlQuery.Append("-")

              If GetThreadLocale() = CLocaleId.CEnglish_United_States then
                 ' A one-digit month or day gets a leading zero. Longer values are written as they
                 ' are.
                 If l_arrDate(0).Length = 1 Then l_sbSqlQuery.Append("0")
                 l_sbSqlQuery.Append(l_arrDate(0))
                 l_sbSqlQuery.Append("-")
                 If l_arrDate(1).Length = 1 Then l_sbSqlQuery.Append("0")
                 l_sbSqlQuery.Append(l_arrDate(1))
              Else
                 If l_arrDate(1).Length = 1 Then l_sbSqlQuery.Append("0")
                 l_sbSqlQuery.Append(l_arrDate(1))
                 l_sbSqlQuery.Append("-")
                 If l_arrDate(0).Length = 1 Then l_sbSqlQuery.Append("0")
                 l_sbSqlQuery.Append(l_arrDate(0))
              End If

              l_sbSqlQuery.Append(" 00:00:00'}")

           End If

           l_sbSqlQuery.Append(" WHERE IDTRSVIRRECCUR = ")
           l_sbSqlQuery.Append(SqlInteger(p_strIdRec))
           l_sbSqlQuery.Append(" AND VIR_TYPE = ")
           l_sbSqlQuery.Append(SqlInteger(p_strVirType))
           l_sbSqlQuery.Append(" AND STOPVIR=1")
           ' VPNAME is bound as the only positional parameter. Its size is the name length plus
           ' one, and a Nothing entity name is sent as "" with size 1.
           l_sbSqlQuery.Append(" AND VPNAME=?")
           l_oCmd.Parameters.Append(l_oCmd.CreateParameter("VPNAME", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(Entity_Name) + 1, If(Entity_Name, "")))

           l_oCmd.CommandText = l_sbSqlQuery.ToString() 
        
        	' adExecuteNoRecords tells ADO not to build a recordset for the UPDATE.
        	l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords) 
           
        	l_oCmd = Nothing

           'Close connection
           l_oConnexion.Close() 
           l_oConnexion = Nothing 

           Exit Try
        Catch l_excError as Exception
           ' No recordset is open in this method, so only the command and connection are handed
           ' over.
           FreeDbContext(nothing, l_oCmd, l_oConnexion, 0) 
           If not WriteStackTrace then
		WriteStackTrace = true
           	RaiseComException ("[16002]"&l_excError.Message &"<!--"&l_excError.StackTrace &"-->")
           Else
           	RaiseComException ("[16002]"&l_excError.Message)
           End If            
        Finally
           l_sbSqlQuery = Nothing      
           l_arrDate = Nothing
        End Try
  End Sub

    '***************************************************************************************
    'NAME : NextDateEcheance
    'Description : Function to compute the next due date of a recurrence
    'IN : 	p_dateLastEchean	(date) 	-> last due date
    '		p_strInterRec	(string)		-> interval of the recurrence
    '		p_strTypeRec	(string)		-> type of the recurrence
    'RETURN : 	next due date
    '***************************************************************************************
    Private Function NextDateEcheance(ByVal p_dateLastEchean as Date, ByVal p_strInterRec as String, ByVal p_strTypeRec as String) as Date
        ' Returns the date one step after p_dateLastEchean: months for type "2", 7×interval days
        ' for "3" and interval days for "4". Any other type returns MinValue. For interval "3",
        ' type 2 adds 3 months, type 3 adds 21 days and type 4 adds 3 days. A non-numeric interval
        ' makes CInt throw, which is reported under [16001].
        NextDateEcheance = DateTime.MinValue
        try
           If p_strTypeRec = "2" then
              ' AddMonths clamps to the end of a shorter month. Because callers feed each result
              ' back in, a day-31 start stays on the clamped day in later months.
              NextDateEcheance = p_dateLastEchean.AddMonths(CInt(p_strInterRec))
              ' Exit Try acts as an early return, so the later type checks are skipped.
              Exit Try 
           End If
           If p_strTypeRec = "3" then
              NextDateEcheance = p_dateLastEchean.AddDays(7*CInt(p_strInterRec))
              Exit Try
           End If
           If p_strTypeRec = "4" then
              NextDateEcheance = p_dateLastEchean.AddDays(CInt(p_strInterRec))
           End If
        Catch l_excError as Exception
           If not WriteStackTrace then
	WriteStackTrace = true
        RaiseComException ("[16001]"&l_excError.Message &"<!--"&l_excError.StackTrace &"-->")
        Else
        RaiseComException ("[16001]"&l_excError.Message)
        End If            
        End Try
  End Function

    '***************************************************************************************
    'NAME : ImplCreateVirFromRec
    'Description : Function to create transactions from due recurrences
    'IN : 	p_strVirType	(string)			-> type of transaction	
    '		p_strDayBeforeEchean	(string)	-> number of days before due date
    '***************************************************************************************
    Public Sub ImplCreateVirFromRec (ByVal p_strVirType as String, ByVal p_strDayBeforeEchean as String) 
        ' Runs as one database transaction. Each active recurrence with a pending due date inside
        ' the look-ahead window is copied into a new VIR row, and its due date is marked done and
        ' linked to that row. The method then writes status history through m_UpdateStatus and
        ' either stops the recurrence or inserts its next due date. The transaction is committed
        ' only after every selected recurrence is processed.
        Dim l_oConnexion as ADODB.Connection = new ADODB.ConnectionClass()
    	Dim l_oCmd as ADODB.Command = new ADODB.Command()
    	Dim l_rsRecUsers as ADODB.Recordset = Nothing
        Dim l_sbSqlQuery as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_rsEcheance as ADODB.Recordset = Nothing
    	Dim l_rsCalcEnd as ADODB.Recordset = Nothing
        Dim l_sbInsertFieldsNames as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_sbInsertFieldsValues as Text.StringBuilder = new Text.StringBuilder("", 4096)
        Dim l_strColumnName as String
        Dim l_dateEcheance as Date
        Dim p_oDataType as DataTypeEnum
        Dim l_lngRank as Long
        Dim l_dateTimeCreat as Date = New DateTime
        Dim l_strDateTimeCreat as String = Nothing
        Dim l_strIdvirRecCur as String = Nothing
        ' The random value and the creation timestamp are written into each new VIR row so the row
        ' can be found again and its generated IDTRSVIR read back.
        Dim l_random As System.Random = New System.Random
        Dim l_strRandom As String = Nothing
        ' Holds the nesting level returned by BeginTrans, which is handed to FreeDbContext on
        ' failure.
        Dim l_lngErrorCount As Integer = 0

        Try

           'Create connection
           InitCommand( l_oCmd, True) 
           l_oConnexion.CursorLocation = CursorLocationEnum.adUseClient 
           l_oConnexion.Open(Dsn_Fi,"","",-1) 
     
	'Initialize connection parameters : date format
           InitConnection (l_oConnexion) 
           l_oCmd.ActiveConnection = l_oConnexion 

           l_lngErrorCount = l_oConnexion.BeginTrans()

           ' Only type "6" joins MANDAT, and it then requires MANDAT.STATUS = 1. Selecting
           ' VIR_RECCUR.* keeps mandate columns out of the copied field list.
           l_sbSqlQuery.Append("SELECT VIR_RECCUR.* FROM VIR_RECCUR")
           If String.Compare(p_strVirType, "6") = 0 Then
               l_sbSqlQuery.Append(" LEFT OUTER JOIN MANDAT ON MANDAT.IDMANDAT = VIR_RECCUR.IDMANDAT ")
           End If
           ' The subquery picks recurrences with at least one due date of STATUS 0 whose day falls
           ' on or before today plus p_strDayBeforeEchean days. Time of day is dropped on both
           ' sides, so with a look-ahead of 2 a due date on day 10 is taken from day 8 onward.
           l_sbSqlQuery.Append(" WHERE IDTRSVIRRECCUR in (SELECT IDTRSVIRRECCUR FROM ECHEANCE WHERE ")

' Dsn_FiType selects the SQL dialect: 2 uses trunc and SYSDATE, 3 uses the ODBC TIMESTAMPADD and
' CURRENT_DATE, and any other value uses DATEADD and getdate.
If Dsn_FiType = 2 Then
	l_sbSqlQuery.Append(" trunc(DATE_ECHEANCE) ")
	l_sbSqlQuery.Append(" <= trunc(SYSDATE + ")
	l_sbSqlQuery.Append(SqlInteger(p_strDayBeforeEchean))
	l_sbSqlQuery.Append(")")
ElseIf Dsn_FiType = 3 Then
	l_sbSqlQuery.Append(" cast(DATE_ECHEANCE AS DATE) ")
	l_sbSqlQuery.Append(" <= TIMESTAMPADD(day,")
	l_sbSqlQuery.Append(SqlInteger(p_strDayBeforeEchean))
	l_sbSqlQuery.Append(",CURRENT_DATE)")
Else 'Sybase / SQL Server
	' A datetime cast to float carries whole days in its integer part and the time as a fraction.
	' FLOOR followed by a cast back therefore gives midnight of the same day.
	l_sbSqlQuery.Append(" CAST(FLOOR(CAST(DATE_ECHEANCE AS float)) AS datetime) ")
	l_sbSqlQuery.Append(" <= CAST(FLOOR(CAST( DATEADD(day,") 
	l_sbSqlQuery.Append(SqlInteger(p_strDayBeforeEchean))
	l_sbSqlQuery.Append(",getdate()) AS float)) AS datetime)")
End If

' The recurrence itself must also have started, be active (STOPVIR 0), repeat (types 2 to 4) and
' match the requested type.
l_sbSqlQuery.Append(" AND STATUS = 0) AND REC_START_DATE <= CAST({fn curdate()} AS DATE) AND STOPVIR=0 AND REC_TYPE in (2,3,4) AND VIR_TYPE =")
            l_sbSqlQuery.Append(SqlInteger(p_strVirType))
            If String.Compare(p_strVirType, "6") = 0 Then
                l_sbSqlQuery.Append(" AND MANDAT.STATUS = 1")
            End If
            l_oCmd.CommandText = l_sbSqlQuery.ToString() 
	 l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)

           l_rsRecUsers = l_oCmd.Execute() 
	While (not l_rsRecUsers.EOF)
		' Both builders are emptied for each recurrence so copied columns from the previous row do
		' not carry over.
		l_sbInsertFieldsNames.Remove(0, l_sbInsertFieldsNames.Length)
		l_sbInsertFieldsValues.Remove(0, l_sbInsertFieldsValues.Length)
		' Every column except the excluded recurrence-only or regenerated ones is copied. Each
		' name and value is written with a leading comma so they append after the fixed column
		' list of the INSERT.
		For i As Integer = 0 To l_rsRecUsers.Fields.Count - 1
                    p_oDataType = l_rsRecUsers.Fields(i).Type
                    l_strColumnName = string.Copy(l_rsRecUsers.Fields(i).Name.ToUpper())
                    If String.Compare(l_strColumnName, "IDTRSVIRRECCUR") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "REC_TYPE") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "REC_INTERVAL") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "REC_START_DATE") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "REC_END_DATE") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "STOPVIR") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "OP_DATE") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "OP_DATE_INIT") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "DATE_TIME_CREAT") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "RANDOM") <> 0 AndAlso _
                          String.Compare(l_strColumnName, "REC_DATE") <> 0 Then

                       ' DBNull.ToString is empty, so null or empty columns are left out of the
                       ' INSERT entirely.
                       If Not String.IsNullOrEmpty(l_rsRecUsers.Fields(i).Value.ToString()) Then
                          If p_oDataType = ADODB.DataTypeEnum.adDBTimeStamp Then
                             l_sbInsertFieldsNames.Append(",")
                             l_sbInsertFieldsNames.Append(l_strColumnName)

                             l_sbInsertFieldsValues.Append(",")
                             l_sbInsertFieldsValues.Append("{ts '")
                             ' Timestamp columns keep only their date part and are written as
                             ' midnight ODBC literals.
                             l_sbInsertFieldsValues.Append(CDate(l_rsRecUsers.Fields(i).Value).ToString("yyyy-MM-dd"))
                             l_sbInsertFieldsValues.Append(" 00:00:00'}")
                          Else
                             Select Case p_oDataType
                                Case ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adVarChar
                                   l_sbInsertFieldsNames.Append(",")
                                   l_sbInsertFieldsNames.Append(l_strColumnName)

                                   l_sbInsertFieldsValues.Append(",N'")
                                   ' Text columns are written as N'...' literals with single
                                   ' quotes doubled, so O'Brien becomes N'O''Brien'.
                                   l_sbInsertFieldsValues.Append(l_rsRecUsers.Fields(i).Value.ToString().Replace("'", "''"))
                                   l_sbInsertFieldsValues.Append("'")
                                Case Else
                                   If p_oDataType = ADODB.DataTypeEnum.adBoolean Then
                                      l_sbInsertFieldsNames.Append(",")
                                      l_sbInsertFieldsNames.Append(l_strColumnName)

                                      l_sbInsertFieldsValues.Append(",")
                                      ' VB's CInt(True) is -1, so multiplying by -1 stores 1 for
                                      ' True and 0 for False.
                                      l_sbInsertFieldsValues.Append((CInt(l_rsRecUsers.Fields(i).Value) * - 1).ToString())
                                   Else
                                      l_sbInsertFieldsNames.Append(",")
                                      l_sbInsertFieldsNames.Append(l_strColumnName)

                                      l_sbInsertFieldsValues.Append(",")
                                      ' Every remaining type, numeric or otherwise, is rendered
                                      ' through AmountToSql.
                                      l_sbInsertFieldsValues.Append(AmountToSql(l_rsRecUsers.Fields(i).Value.ToString()))
                                   End If
                             End Select
                          End If
                       End If

                    Else
                       ' Excluded columns that need a fresh value are handled here: REC_DATE gets
                       ' the database's current time.
                       If l_strColumnName = "REC_DATE" Then
                          l_sbInsertFieldsNames.Append(",")
                          l_sbInsertFieldsNames.Append(l_strColumnName)
                          l_sbInsertFieldsValues.Append(",{fn now()}")
                       End If
					If l_strColumnName = "DATE_TIME_CREAT" Then
                          ' The local creation time becomes an ODBC literal of the form {ts
                          ' 'yyyy-MM-dd HH:mm:ss'}. The escaped characters produce the literal
                          ' "ts" and quotes, and the invariant culture keeps the separators fixed.
                          ' The lookup below compares this exact text.
                          l_dateTimeCreat = System.DateTime.Now
                          l_strDateTimeCreat = l_dateTimeCreat.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                          l_sbInsertFieldsNames.Append(",")
                          l_sbInsertFieldsNames.Append(l_strColumnName)
                          l_sbInsertFieldsValues.Append(",")
                          l_sbInsertFieldsValues.Append(l_strDateTimeCreat)
                       End If

                       If l_strColumnName = "RANDOM" Then
                          ' Next returns a value from 0 up to, but excluding, the object's hash
                          ' code masked to a non-negative Integer.
                          l_strRandom = l_random.Next(l_random.GetHashCode() And Integer.MaxValue).ToString()
                          l_sbInsertFieldsNames.Append(",")
                          l_sbInsertFieldsNames.Append(l_strColumnName)
                          l_sbInsertFieldsValues.Append(",")
                          l_sbInsertFieldsValues.Append(l_strRandom)
                       End If
					' The recurrence id is captured as raw text and is inserted unquoted into the
					' queries that follow.
					If l_strColumnName = "IDTRSVIRRECCUR" Then
						l_strIdvirRecCur = l_rsRecUsers.Fields(i).Value.ToString()
					End If
				End If
                 Next
			' Reads the rank and date of the first pending due date returned for this recurrence.
			' These become the new transaction's dates and the row marked done below.
			l_sbSqlQuery.Append("SELECT RANK,DATE_ECHEANCE from ECHEANCE WHERE IDTRSVIRRECCUR = ")
			l_sbSqlQuery.Append(l_strIdvirRecCur)
			l_sbSqlQuery.Append(" AND STATUS = 0")

                 l_oCmd.CommandText = l_sbSqlQuery.ToString()
		   l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)

                 l_rsEcheance = l_oCmd.Execute
                 If not l_rsEcheance.EOF Then
				l_lngRank = CLng(l_rsEcheance.Fields("RANK").Value)
				l_dateEcheance = CDate(l_rsEcheance.Fields("DATE_ECHEANCE").Value)
                 Else
				' A recurrence selected for generation must still have a pending due date.
				RaiseComException("ECHEANCE TABLE WAS NOT CORRECTLY FILLED")
                 End If	

		   ' OP_DATE, OP_DATE_INIT and VAL_DATE all get the due date. The status user columns get
		   ' the current user, STATUS_DATE gets the current time, and STATUS, SOURCE and
		   ' RECCURRENT get 1, 0 and 1. The copied columns follow.
		   l_sbSqlQuery.Append("INSERT INTO VIR (OP_DATE,OP_DATE_INIT,VAL_DATE,STATUS_FULLVUNAME,STATUS_VUNAME,STATUS_DATE,STATUS,SOURCE,RECCURRENT")
			l_sbSqlQuery.Append(l_sbInsertFieldsNames.ToString())
			l_sbSqlQuery.Append(") VALUES (")
				l_sbSqlQuery.Append("{ts '")
				l_sbSqlQuery.Append(l_dateEcheance.ToString("yyyy-MM-dd"))
			l_sbSqlQuery.Append(" 00:00:00'},")
					l_sbSqlQuery.Append("{ts '")
				l_sbSqlQuery.Append(l_dateEcheance.ToString("yyyy-MM-dd"))
			l_sbSqlQuery.Append(" 00:00:00'},")
			l_sbSqlQuery.Append("{ts '")
				l_sbSqlQuery.Append(l_dateEcheance.ToString("yyyy-MM-dd"))
					l_sbSqlQuery.Append(" 00:00:00'},N'")
			' The full user name has its quotes doubled. User_Name is inserted as it is.
			l_sbSqlQuery.Append(FullUser_Name.Replace("'","''"))
			l_sbSqlQuery.Append("','")
			l_sbSqlQuery.Append(User_Name)
			l_sbSqlQuery.Append("',{fn now()},1,0,1")
			l_sbSqlQuery.Append(l_sbInsertFieldsValues.ToString())
			l_sbSqlQuery.Append(")")

			' Closed here because l_rsEcheance is reassigned for the lookup of the new row.
			l_rsEcheance.Close()
                 l_rsEcheance = Nothing

           		l_oCmd.CommandText = l_sbSqlQuery.ToString() 
			l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)
           		l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

           		' The INSERT returns no key, so the new row is found by entity, user, type,
           		' creation timestamp and random value. The first matching row supplies IDTRSVIR
           		' and OP_DATE. This depends on VIR_RECCUR having DATE_TIME_CREAT and RANDOM
           		' columns, since their values are set only when those columns appear in the copy
           		' loop.
           		l_sbSqlQuery.Append("SELECT IDTRSVIR,OP_DATE FROM VIR WHERE VPNAME='")
           		l_sbSqlQuery.Append(l_rsRecUsers.Fields("VPNAME").Value.ToString())
           		l_sbSqlQuery.Append("' and VUNAME='")
           		l_sbSqlQuery.Append(l_rsRecUsers.Fields("VUNAME").Value.ToString())
           		l_sbSqlQuery.Append("' and VIR_TYPE=")
           		l_sbSqlQuery.Append(SqlInteger(p_strVirType))
           		l_sbSqlQuery.Append(" and DATE_TIME_CREAT=")
           		l_sbSqlQuery.Append(l_strDateTimeCreat)
         		l_sbSqlQuery.Append(" and RANDOM=")
           		l_sbSqlQuery.Append(l_strRandom)

              	l_oCmd.CommandText = l_sbSqlQuery.ToString()
           		l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)
              	l_rsEcheance = l_oCmd.Execute()
              	
              	'Update Echeance
			l_sbSqlQuery.Append("UPDATE ECHEANCE SET STATUS = 1, IDTRSVIR = ")
			l_sbSqlQuery.Append(l_rsEcheance.Fields("IDTRSVIR").Value.ToString())
			l_sbSqlQuery.Append(" WHERE IDTRSVIRRECCUR = ")
			l_sbSqlQuery.Append(l_strIdvirRecCur)
			l_sbSqlQuery.Append(" AND RANK = ")
			l_sbSqlQuery.Append(l_lngRank)

           		l_oCmd.CommandText = l_sbSqlQuery.ToString() 
			l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)
           		l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords) 

           		'Update STATUS_VIR
           		Call m_UpdateStatus(l_oCmd, l_rsEcheance.Fields("IDTRSVIR").Value.ToString(), "1", l_rsRecUsers.Fields("ACCT_FROM").Value.ToString(), l_rsRecUsers.Fields("AMOUNT").Value.ToString(), l_rsRecUsers.Fields("CURRENCY_AMOUNT").Value.ToString(), CDate(l_rsEcheance.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"), l_rsRecUsers.Fields("BENEF_NAME").Value.ToString(), l_rsRecUsers.Fields("DESTINATAIRE").Value.ToString(), l_rsRecUsers.Fields("VPNAME").Value.ToString())

			'Check whether stopping date with equal to last echeance date.
			If Dsn_FiType = 2 Then
				' D is -1 when there is no end date. Otherwise it is the next due date minus the
				' last due date allowed by the end date, in days, with that last date computed by
				' the database functions GetFirstEcheance and GetLastEcheance. One branch
				' subtracts the dates directly and the other uses DATEDIFF(dd, last, next), and
				' both give next minus last. If the last allowed day is 30, a next date on day 31
				' gives D = 1 and a next date on day 30 gives D = 0.
				l_sbSqlQuery.Append("SELECT ")
				l_sbSqlQuery.Append("CASE WHEN REC_END_DATE IS NULL THEN -1 ELSE ({ts '")
				l_sbSqlQuery.Append(NextDateEcheance(l_dateEcheance, l_rsRecUsers.Fields("REC_INTERVAL").Value.ToString(), l_rsRecUsers.Fields("REC_TYPE").Value.ToString()).ToString("yyyy-MM-dd"))
				l_sbSqlQuery.Append(" 00:00:00'} - GetLastEcheance(GetFirstEcheance(REC_START_DATE,REC_INTERVAL,OP_DATE,REC_TYPE),REC_INTERVAL,REC_END_DATE,REC_TYPE)) END AS D FROM VIR_RECCUR WHERE IDTRSVIRRECCUR=")
			Else
				l_sbSqlQuery.Append("SELECT ")
				l_sbSqlQuery.Append("CASE WHEN REC_END_DATE IS NULL THEN -1 ELSE (DATEDIFF(dd,dbo.GetLastEcheance(dbo.GetFirstEcheance(REC_START_DATE,REC_INTERVAL,OP_DATE,REC_TYPE),REC_INTERVAL,REC_END_DATE,REC_TYPE),{ts '")
				l_sbSqlQuery.Append(NextDateEcheance(l_dateEcheance, l_rsRecUsers.Fields("REC_INTERVAL").Value.ToString(), l_rsRecUsers.Fields("REC_TYPE").Value.ToString()).ToString("yyyy-MM-dd"))
				l_sbSqlQuery.Append(" 00:00:00'})) END AS D FROM VIR_RECCUR WHERE IDTRSVIRRECCUR=")
			End If

			l_sbSqlQuery.Append(l_strIdvirRecCur)

			l_oCmd.CommandText = l_sbSqlQuery.ToString()
			l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)
			l_rsCalcEnd = l_oCmd.Execute

			' A null D means the end date could not be related to a due date, so the recurrence is
			' rejected.
			If l_rsCalcEnd.Fields("D").Value Is System.DBNull.Value Then

				RaiseComException("DATE PARAMETER IS WRONG. END DATE SHOULD BE GREATER THAN LAST ECHEANCE DATE.")

			ElseIf CLng(l_rsCalcEnd.Fields("D").Value) > 0 Then

				' A positive D means the next date would pass the end. STOPVIR = 2 takes the
				' recurrence out of later runs, which select STOPVIR 0, and out of ImplMdfVirRec,
				' which needs STOPVIR 1.
				l_sbSqlQuery.Append("UPDATE VIR_RECCUR SET STOPVIR = 2 WHERE IDTRSVIRRECCUR=")
				l_sbSqlQuery.Append(l_strIdvirRecCur)

			Else

				'Insert Echeance
				l_sbSqlQuery.Append("INSERT INTO ECHEANCE (IDTRSVIRRECCUR,IDTRSVIR,RANK,DATE_ECHEANCE,STATUS,VPNAME) VALUES (")
				' D of zero or less, including -1 for no end date, stores the next pending due
				' date with rank + 1, status 0, no transaction and the recurrence's VPNAME.
				l_sbSqlQuery.Append(l_strIdvirRecCur)
				l_sbSqlQuery.Append(",NULL,")
				l_sbSqlQuery.Append(l_lngRank + 1)
				l_sbSqlQuery.Append(",")
				l_sbSqlQuery.Append("{ts '")
				l_sbSqlQuery.Append(NextDateEcheance(l_dateEcheance, l_rsRecUsers.Fields("REC_INTERVAL").Value.ToString(), l_rsRecUsers.Fields("REC_TYPE").Value.ToString()).ToString("yyyy-MM-dd"))
				l_sbSqlQuery.Append(" 00:00:00'}")
				l_sbSqlQuery.Append(",0,'")
				l_sbSqlQuery.Append(l_rsRecUsers.Fields("VPNAME").Value.ToString())
				l_sbSqlQuery.Append("')")

			End If

			'Add this to inner while to close recordsets.
			l_rsCalcEnd.Close()
			' Both per-recurrence recordsets are closed inside the loop, so each iteration starts
			' with none open.
			l_rsCalcEnd = Nothing

			l_rsEcheance.Close()
			l_rsEcheance = Nothing

			' Runs whichever statement was built above, either the stop update or the due-date
			' insert. The null branch raised before reaching this point.
			l_oCmd.CommandText = l_sbSqlQuery.ToString()
			l_sbSqlQuery.Remove(0,l_sbSqlQuery.length)
			l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords) 

		l_rsRecUsers.MoveNext
		
           End While
           ' The commit comes only after every recurrence has been processed. A failure on any one
           ' goes to the Catch before commit, and the BeginTrans level is passed on to
           ' FreeDbContext.
           l_oConnexion.CommitTrans()
           l_oCmd = Nothing

           'Close connection
           l_oConnexion.Close() 
           l_oConnexion = Nothing 

           Exit Try
        Catch l_excError as Exception
	' Each recordset that may still be open is freed on its own. The last call also receives the
	' command, the connection and the transaction level.
	FreeDbContext(l_rsCalcEnd, Nothing, Nothing, 0)
           FreeDbContext(l_rsEcheance, Nothing, Nothing, 0)
           FreeDbContext(l_rsRecUsers, l_oCmd, l_oConnexion, l_lngErrorCount) 
	If not WriteStackTrace then
		WriteStackTrace = true
           	RaiseComException ("[16003]"&l_excError.Message &"<!--"&l_excError.StackTrace &"-->")
           Else
           	RaiseComException ("[16003]"&l_excError.Message)
           End If            
        Finally
           l_sbSqlQuery = Nothing
           l_sbInsertFieldsValues = Nothing
           l_sbInsertFieldsNames = Nothing
            l_dateTimeCreat = DateTime.MinValue
            l_strDateTimeCreat = Nothing
            l_strIdvirRecCur = Nothing
            l_strRandom = Nothing
            l_random = Nothing
        End Try
  End Sub

    '***************************************************************************************
    'NAME : m_UpdateStatus
    'Description : Function to write the status history of a transaction and to
    '              put it on hold when a third party still has to be validated
    'IN : 	p_oCmd     (Command) 	-> command on the open connection
    '		p_strIdTrsVir	(string)			-> ID of the transaction	
    '***************************************************************************************
    Private Sub m_UpdateStatus (ByRef p_oCmd as ADODB.Command, ByVal p_strIdTrsVir as string, ByVal p_strStatus As String, ByVal p_strAcctFrom as string, ByVal p_strAmount as string, ByVal p_strCurrencyAmount as string, ByVal p_strOpDate as string, ByVal p_strBenefName as String, ByVal p_strPayeName as String, ByVal l_strVpName as String)
        ' Runs on the caller's command, and therefore on its connection and transaction. It first
        ' writes a status history row. It then reads the entity's VALIDTIERS rule, treating a
        ' missing rule as 1. When the rule is 1 and the beneficiary or payee has VALIDTIERS 0, it
        ' sets the VIR status to 10 and writes a second history row with status 10.
        Dim l_strQuery as Text.StringBuilder = new Text.StringBuilder("", 512)
        Dim l_rs as ADODB.Recordset = Nothing
        Dim l_iValidTiers as Integer
        Dim l_strStatusTable as String = "STATUS_VIR"
        Dim l_strVirTable as String = "VIR"
        Try
            l_strQuery.Append("insert into ")
            l_strQuery.Append(l_strStatusTable)
            l_strQuery.Append(" (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE) ")
            l_strQuery.Append(" values ( ")
            l_strQuery.Append(p_strIdTrsVir)
            l_strQuery.Append(",")
            l_strQuery.Append(p_strStatus)
            l_strQuery.Append(",{fn now()}")
            l_strQuery.Append(",'")
            l_strQuery.Append(User_Name)
            l_strQuery.Append("'")
            l_strQuery.Append(",N'")
            l_strQuery.Append(FullUser_Name.Replace("'","''"))
            l_strQuery.Append("'")
           ' Empty optional values are written as SQL null instead of empty literals.
           If string.IsNullOrEmpty(p_strAcctFrom) Then
              l_strQuery.Append(",null")
           Else
              l_strQuery.Append(",N'")
              l_strQuery.Append(p_strAcctFrom)
              l_strQuery.Append("'")
           End If

           If string.IsNullOrEmpty(p_strAmount) Then
              l_strQuery.Append(",null")
           Else
              l_strQuery.Append(",")
              l_strQuery.Append(AmountToSql(p_strAmount))
           End If
           If string.IsNullOrEmpty(p_strCurrencyAmount) Then
              l_strQuery.Append(",null")
           Else
              l_strQuery.Append(",N'")
              l_strQuery.Append(p_strCurrencyAmount)
              l_strQuery.Append("'")
           End If
           If string.IsNullOrEmpty(p_strOpDate) Then
              l_strQuery.Append(",null")
           Else
              l_strQuery.Append(",")
              ' p_strOpDate must be exactly MM/dd/yyyy. Characters 6 to 9 are the year, 0 to 1 the
              ' month and 3 to 4 the day, so "03/07/YYYY" becomes YYYY-03-07. A shorter string
              ' throws, which is reported under [16004].
              l_strQuery.Append("{ts '" & p_strOpDate.Substring(6, 4) & "-" & p_strOpDate.Substring(0, 2) & "-" & p_strOpDate.Substring(3, 2) & " 00:00:00'}")
           End If

            l_strQuery.Append(" )")
            p_oCmd.CommandText = l_strQuery.ToString()
            l_strQuery.Remove(0, l_strQuery.Length)
            p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

            'triggers
            l_strQuery.Append("select VALIDTIERS from GESTION_REGLE where VPNAME='")
            l_strQuery.Append(l_strVpName)
            l_strQuery.Append("'")
            p_oCmd.CommandText = l_strQuery.ToString()
            l_strQuery.Remove(0, l_strQuery.Length)
            'valid tiers flag of company
            l_rs = p_oCmd.Execute()
            ' Without a rule row for the entity, the beneficiary check still runs.
            If not l_rs.EOF Then
                l_iValidTiers = CType(l_rs("VALIDTIERS").Value, Int32)
            Else
                l_iValidTiers = 1
            End If
            l_rs.Close()
            l_rs = Nothing
            'valid tiers flag of benef or paye
            If l_iValidTiers = 1 Then

                ' The query matches either party by name with quotes doubled. Any row found means
                ' at least one of them still has VALIDTIERS 0.
                l_strQuery.Append("select VALIDTIERS from BENEF WHERE BENEF_NAME in (N'")
                l_strQuery.Append(p_strBenefName.Replace("'","''"))
                l_strQuery.Append("',N'")
                l_strQuery.Append(p_strPayeName.Replace("'","''"))
                l_strQuery.Append("') AND VALIDTIERS = 0 AND VPNAME='")
                l_strQuery.Append(l_strVpName)
                l_strQuery.Append("'")
                p_oCmd.CommandText = l_strQuery.ToString()
                l_strQuery.Remove(0, l_strQuery.Length)
                l_rs = p_oCmd.Execute()

                If Not l_rs.EOF Then

                    ' The transaction is set to status 10, limited to the same entity.
                    l_strQuery.Append("UPDATE ")
                    l_strQuery.Append(l_strVirTable)
                    l_strQuery.Append(" SET STATUS = 10 WHERE IDTRSVIR = ")
                    l_strQuery.Append(p_strIdTrsVir)
                    l_strQuery.Append(" AND VPNAME = '")
                    l_strQuery.Append(l_strVpName)
                    l_strQuery.Append("'")

                    p_oCmd.CommandText = l_strQuery.ToString()
                    l_strQuery.Remove(0, l_strQuery.Length)
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                    ' Repeats the first history row with status 10, so the history shows both the
                    ' creation status and the hold.
                    l_strQuery.Append("insert into ")
                    l_strQuery.Append(l_strStatusTable)
                    l_strQuery.Append(" (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE) ")
                    l_strQuery.Append(" values ( ")
                    l_strQuery.Append(p_strIdTrsVir)
                    l_strQuery.Append(",10,{fn now()}")
                    l_strQuery.Append(",'")
                    l_strQuery.Append(User_Name)
                    l_strQuery.Append("'")
                    l_strQuery.Append(",N'")
                    l_strQuery.Append(FullUser_Name.Replace("'","''"))
                    l_strQuery.Append("'")
                    If string.IsNullOrEmpty(p_strAcctFrom) Then
                        l_strQuery.Append(",null")
                    Else
                        l_strQuery.Append(",N'")
                        l_strQuery.Append(p_strAcctFrom)
                        l_strQuery.Append("'")
                    End If

                    If string.IsNullOrEmpty(p_strAmount) Then
                        l_strQuery.Append(",null")
                    Else
                        l_strQuery.Append(",")
                        l_strQuery.Append(AmountToSql(p_strAmount))
                    End If
                    If string.IsNullOrEmpty(p_strCurrencyAmount) Then
                        l_strQuery.Append(",null")
                    Else
                        l_strQuery.Append(",N'")
                        l_strQuery.Append(p_strCurrencyAmount)
                        l_strQuery.Append("'")
                    End If
                    If string.IsNullOrEmpty(p_strOpDate) Then
                        l_strQuery.Append(",null")
                    Else
                        l_strQuery.Append(",")
                        l_strQuery.Append("{ts '" & p_strOpDate.Substring(6, 4) & "-" & p_strOpDate.Substring(0, 2) & "-" & p_strOpDate.Substring(3, 2) & " 00:00:00'}")
                    End If

                    l_strQuery.Append(" )")
                    p_oCmd.CommandText = l_strQuery.ToString()
                    l_strQuery.Remove(0, l_strQuery.Length)
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                End If
                ' Closed whether or not a row was found. This recordset exists only when the rule
                ' was 1.
                l_rs.Close()
                l_rs = Nothing
            End If

            Exit Try
        Catch l_excError as Exception
           ' Only the recordset is freed here because the command and connection belong to the
           ' caller.
           FreeDbContext(l_rs, Nothing, Nothing, 0) 
           If not WriteStackTrace then
	WriteStackTrace = true
            RaiseComException ("[16004]"&l_excError.Message &"<!--"&l_excError.StackTrace &"-->")
           Else
            RaiseComException ("[16004]"&l_excError.Message)
           End If            
        Finally
            l_strQuery = Nothing            
        End Try
    End Sub

End Class
