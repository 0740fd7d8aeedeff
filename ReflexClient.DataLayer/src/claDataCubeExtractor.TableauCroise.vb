' Sets SQL select and group-by text on rows of the cube schema held in ei, and builds up a second
' text in fn as it goes. fp first calls gg and clears fn. It then handles a fixed series of field
' names: each one that appears in fb (or, in some steps, fc) is looked up in ei.dtCubeChamp and
' gets fragments built from ex, ew and fa. Last, it walks ff and writes "Deriv_" aliased
' expressions for every listed field that fb or fc names. All of these fields must be filled
' before fp is called.
#Region " IMPORTS "

Imports ReflexClient.Common


Imports Microsoft.VisualBasic.CompilerServices
Imports System.Linq
Imports System.Data.SqlClient

#End Region

Partial Public Class claDataCubeExtractor
	Inherits ReflexClient.DataLayer.claDataAccess


#Region " MEMBRES "

	Private ei As ReflexClient.Common.dsCubeSchema
	Private ep As ReflexClient.Common.claXMLCubeExternaldataSchema

	Private ew As String
	Private ex As String
	Private fa As String

	Private fb As List(Of String)
	Private fc As List(Of String)
	Private ff As ArrayList

	''' <summary>
	''' Text built by fp; it is emptied at the start of each call, so it only holds what one run
	''' appended.
	''' </summary>
	Private fn As String

#End Region

#Region " PROTEGEES "

	Private Sub fp()
		Dim hs_CubeField As dsCubeSchema.dtCubeChampRow
		Dim hs_Field As dsCubeSchema.dtCubeChampRow
		Dim hs_SourceField As dsCubeSchema.dtCubeChampRow
		Dim WrittenDestinazion_Alias As String = ""
		Dim Fieldname As String = ""
		Dim WrittenChampSource As String = ""
		Dim fieldnameID As String = ""
		Dim WrittenchampSourceLib As String = ""
		Dim WrittenDisplayaliasLib As String = ""
		Dim WrittenDisplayalias As String = ""
		Dim WrittenSousRequete As String = ""
		Dim WrittenCategorie As String

		gg()
		fn = ""

		' Each block below changes a row only if the lookup finds it; a missing row is skipped
		' without error.
		If fb.Contains("") Then
			hs_CubeField = ei.dtCubeChamp.FindByFieldName("")
			If Not hs_CubeField Is Nothing Then
				hs_CubeField.HS_SQLSelect = "" & ex & ""
				hs_CubeField.HS_SQLGroupBy = ""
				fn &= ""
			End If
		ElseIf fc.Contains("") Then
			fn &= ""
		End If

		If fb.Contains("") Then
			hs_CubeField = ei.dtCubeChamp.FindByFieldName("")
			If Not hs_CubeField Is Nothing Then
				hs_CubeField.HS_SQLSelect = "" & ex & ""
				hs_CubeField.HS_SQLGroupBy = ""
				fn &= ""
			End If
		End If

		If fb.Contains("") OrElse fc.Contains("") Then
			' The Contains check stops the same text from being appended twice.
			If Not fn.Contains("") Then
				fn &= ""
			End If
		End If

		If fb.Contains("") Then
			hs_CubeField = ei.dtCubeChamp.FindByFieldName("")
			If Not hs_CubeField Is Nothing Then
				hs_CubeField.HS_SQLSelect = ""
				hs_CubeField.HS_SQLGroupBy = ""
				' The same sub-query is added to both select and group-by so the two clauses stay
				' matched.
				WrittenSousRequete = "" & ex & "" & fa & ""
				hs_CubeField.HS_SQLSelect &= WrittenSousRequete & ""
				hs_CubeField.HS_SQLGroupBy &= WrittenSousRequete & ""
				fn &= ""
				WrittenCategorie = ""
				fn &= ""
				fn &= String.Format("", WrittenCategorie)
			End If
		End If

		If fb.Contains("") Then
			hs_CubeField = ei.dtCubeChamp.FindByFieldName("")
			If Not hs_CubeField Is Nothing Then
				hs_CubeField.HS_SQLSelect = "" & ew & ""
				hs_CubeField.HS_SQLGroupBy = ""
				fn &= ""
				fn &= ""
				fn &= ""
			End If
		End If

		If fb.Contains("") Then
			fq()
		End If

		If ListeCat.Contains("") Then
			hs_CubeField = ei.dtCubeChamp.FindByFieldName("")
			If Not hs_CubeField Is Nothing Then
				hs_CubeField.HS_SQLSelect = ""
				hs_CubeField.HS_SQLGroupBy = ""
				' ep decides whether the category row gets the sub-query form or the plain
				' fragment.
				If ep.ContainsCategorie("") Then
					WrittenSousRequete = ""
					hs_CubeField.HS_SQLSelect &= WrittenSousRequete & " "
					hs_CubeField.HS_SQLGroupBy &= WrittenSousRequete & ""
				Else
					hs_CubeField.HS_SQLSelect &= ""
					hs_CubeField.HS_SQLGroupBy &= ""
				End If
				fn &= ""
			End If
		End If

		'Its time to build main select of Tableau croisé DInamique
		For Each Fieldname In ff
			' For example, "abcd.Nom" becomes "abcd_Nom"; a field counts if either its dotted or
			' its underscored form is in fb or fc.
			fieldnameID = Fieldname.Replace(".", "_")
			If fb.Contains(Fieldname) _
			OrElse fc.Contains(Fieldname) _
			OrElse fb.Contains(fieldnameID) _
			OrElse fc.Contains(fieldnameID) Then
				' Substring(4) drops the first four characters, so "abcdNom" becomes "CANom"; a
				' name shorter than four characters throws.
				WrittenChampSource = "CA" & Fieldname.Substring(4)
				WrittenchampSourceLib = "CA" & fieldnameID.Substring(4)
				hs_SourceField = ei.dtCubeChamp.FindByFieldName(Fieldname)
				' Both the dotted row and the underscored row must exist, or nothing is written
				' for this field.
				If Not hs_SourceField Is Nothing Then
					hs_Field = ei.dtCubeChamp.FindByFieldName(fieldnameID)
					If Not hs_Field Is Nothing Then
						WrittenDisplayalias = hs_SourceField.DisplayAlias
						WrittenDisplayaliasLib = hs_Field.DisplayAlias

						' Only fb membership writes text; a name found only in fc gets into the
						' loop but is left unchanged.
						If fb.Contains(fieldnameID) Then
							WrittenDestinazion_Alias = "Deriv_" & fieldnameID
							hs_Field.HS_SQLSelect = WrittenDestinazion_Alias & "" & WrittenDisplayaliasLib & " " & ex & " And " & WrittenchampSourceLib & ""
							hs_Field.HS_SQLGroupBy = WrittenDestinazion_Alias & "" & WrittenDisplayaliasLib & ""
							fn &= "" & WrittenDisplayaliasLib & "" & WrittenDestinazion_Alias & "" & WrittenDisplayaliasLib & ""
						End If

						If fb.Contains(Fieldname) Then
							WrittenDestinazion_Alias = "Deriv_" & Fieldname
							hs_SourceField.HS_SQLSelect = WrittenDestinazion_Alias & "" & WrittenDisplayalias & "" & ex & " And " & WrittenChampSource & ""
							hs_SourceField.HS_SQLGroupBy = WrittenDestinazion_Alias & "" & WrittenDisplayalias & ""
							fn &= "" & WrittenDisplayalias & "" & WrittenDestinazion_Alias & "" & WrittenDisplayalias & ""
						End If
					End If
				End If
			End If
		Next

	End Sub

#End Region

End Class
