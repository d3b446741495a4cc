' Removes the Unipay change-tracking objects from the database in two passes: it reads the table
' and field list from UP_TCO_SYS_PK, then the same kind of list from UP_TCO_UNI_PK. For each row
' it drops the trigger UP_<table>_PK and the column UP_<field> on that table. Both drops are
' guarded by existence checks, so the routine can run again on a database that is already clean.
' Any failure is passed on as a COM exception tagged [12025].
Imports System.Data.SqlClient
Imports System.Text
Imports ADODB
Imports Sage.Eb.Sync.Data
Partial Public Class ImplAPRUN
    Inherits BASE

#Region "Routine CleanUnipayModel"

	''' <summary>Cette routine supprime les triggers de mise à jour dans les tables qui ont été créés par Up_CreateUnipayModel()</summary>
	'''<param name="p_oCmd">La commande de la session ADO</param>
	'''<param name="p_strSysSchema">le nom du schéma Sys</param>
	'''<param name="p_strUniSchema">le nom du schéma Uni</param>
	Private Sub m_CleanUnipayModel(ByRef p_oCmd As ADODB.Command, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)

		' One builder is reused for every statement, so it is emptied after each CommandText
		' assignment; otherwise the next statement would be appended to the previous one.
		Dim l_strSQL As New System.Text.StringBuilder("", 512)
		Dim l_rs As ADODB.Recordset = Nothing
		Dim l_ColumnValues As Array
		Dim i As Integer

		Try

			'//on supprime les triggers pour Unipay
			'//on récupère la liste des champs a modifier
			l_strSQL.Append("SELECT STABNAME,FIELDNAME,NATURE,LNG FROM UP_TCO_SYS_PK")
			p_oCmd.CommandText = l_strSQL.ToString
			l_strSQL.Remove(0, l_strSQL.Length)
			' Only the first two columns are used below: index 0 is the table name and index 1 is
			' the field name.
			l_rs = p_oCmd.Execute()
			If l_rs.EOF = False Then

				'//je ferme le RecordSet
				l_ColumnValues = l_rs.GetRows()
				l_rs.Close()
				l_rs = Nothing

				' GetRows returns a (field, row) array, so dimension 1 holds the row count. Three
				' rows give i = 0 to 2.
				For i = 0 To l_ColumnValues.GetLength(1) - 1

					' When Dsn_FiType is 2 the list is still read, but no drop statement is sent
					' for any row.
					If Dsn_FiType <> 2 Then
						' Example: for the row CLIENT / CODE, this drops trigger UP_CLIENT_PK if
						' sysobjects lists it as type TR. It then drops column UP_CODE from CLIENT
						' if syscolumns has it. The guards keep an absent object from raising an
						' error into the Catch.
						l_strSQL.Append("IF EXISTS (select 1 from sysobjects where id = object_id('UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("_PK') and type = 'TR')")
						l_strSQL.Append(" BEGIN ")
						l_strSQL.Append(" DROP TRIGGER UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("_PK ")
						l_strSQL.Append(" END ")

						p_oCmd.CommandText = l_strSQL.ToString
						l_strSQL.Remove(0, l_strSQL.Length)
						' adExecuteNoRecords tells ADO that the DDL returns no rows, so no
						' recordset is built.
						p_oCmd.Execute(, , CInt(ADODB.ExecuteOptionEnum.adExecuteNoRecords))

						l_strSQL.Append(" IF EXISTS(select 1 from syscolumns where OBJECT_NAME(syscolumns.id)= '")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("' and syscolumns.name= 'UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(1, i).ToString)
						l_strSQL.Append("') ")
						l_strSQL.Append(" BEGIN ")
						l_strSQL.Append(" ALTER TABLE ")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append(" DROP COLUMN UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(1, i).ToString)
						l_strSQL.Append(" END ")

						p_oCmd.CommandText = l_strSQL.ToString
						l_strSQL.Remove(0, l_strSQL.Length)
						p_oCmd.Execute(, , CInt(ADODB.ExecuteOptionEnum.adExecuteNoRecords))

					End If

				Next
			Else
				l_rs.Close()
				l_rs = Nothing
			End If

			'//on supprime les triggers pour toutes les autres BDs
			'//on récupère la liste des champs a modifier
			l_strSQL.Append("SELECT UTABNAME,FIELDNAME,NATURE,LNG FROM UP_TCO_UNI_PK")
			p_oCmd.CommandText = l_strSQL.ToString
			l_strSQL.Remove(0, l_strSQL.Length)
			l_rs = p_oCmd.Execute()
			' Unlike the first pass, there is no Else branch here, so an empty result leaves l_rs
			' open for the Finally block to release.
			If l_rs.EOF = False Then

				'//je ferme le RecordSet
				l_ColumnValues = l_rs.GetRows()
				l_rs.Close()
				l_rs = Nothing

				For i = 0 To l_ColumnValues.GetLength(1) - 1

					If Dsn_FiType <> 2 Then
						l_strSQL.Append("IF EXISTS (select 1 from sysobjects where id = object_id('UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("_PK') and type = 'TR')")
						l_strSQL.Append(" BEGIN ")
						l_strSQL.Append(" DROP TRIGGER UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("_PK ")
						l_strSQL.Append(" END ")

						p_oCmd.CommandText = l_strSQL.ToString
						l_strSQL.Remove(0, l_strSQL.Length)
						p_oCmd.Execute(, , CInt(ADODB.ExecuteOptionEnum.adExecuteNoRecords))

						l_strSQL.Append(" IF EXISTS(select 1 from syscolumns where OBJECT_NAME(syscolumns.id)= '")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append("' and syscolumns.name= 'UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(1, i).ToString)
						l_strSQL.Append("') ")
						l_strSQL.Append(" BEGIN ")
						l_strSQL.Append(" ALTER TABLE ")
						l_strSQL.Append(l_ColumnValues.GetValue(0, i).ToString)
						l_strSQL.Append(" DROP COLUMN UP_")
						l_strSQL.Append(l_ColumnValues.GetValue(1, i).ToString)
						l_strSQL.Append(" END ")

						p_oCmd.CommandText = l_strSQL.ToString
						l_strSQL.Remove(0, l_strSQL.Length)
						p_oCmd.Execute(, , CInt(ADODB.ExecuteOptionEnum.adExecuteNoRecords))
					End If

				Next
			End If

		Catch ex As Exception

			' The shared WriteStackTrace flag attaches the stack trace, inside an HTML comment,
			' only to the first error raised. Later errors carry just the message.
			If WriteStackTrace = False Then
				WriteStackTrace = True
				RaiseComException("[12025]" & ex.Message & "<!--" & ex.StackTrace & "-->")
			Else
				RaiseComException("[12025]" & ex.Message)
			End If

		Finally
			' This runs on both success and failure, so a recordset still open after an exception
			' is also released.
			FreeDbContext(l_rs, Nothing, Nothing, 0)
			l_strSQL = Nothing
		End Try

	End Sub

#End Region

End Class
