' Recomputes depth labels in the active ZwCAD drawing and looks up a manhole's neighbour in an
' ordered list stored as extended data (xdata). PROMJENA_DUB_ISKOPA_L and PROMJENA_DUB_ISKOPA_D
' find "ESSO_KT" block references tagged with two xdata applications. For each block they find
' TEXT entities tagged the same way and rewrite the matching ones as the block's Y position minus
' a given Y, to two decimals. oib_cijevi_poslije and oib_cijevi_prije read a semicolon-separated
' id list from tagged circles and return the entry after or before a given id. Each function opens
' its own transaction on the active document, and they share no state.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices

Partial Module Module1_h

	''' <summary>
	''' Rewrites the text that belongs to each matching block when its xdata names this id with the
	''' code "TDIL". Changes are committed only if the loop finishes; an early Return disposes the
	''' transaction uncommitted, which rolls back any text already rewritten in this call. The
	''' function is declared without a type, so it returns Object, and every path returns 0.
	''' </summary>
	Public Function PROMJENA_DUB_ISKOPA_L(ByVal oib_r As String, lejer_r As String, Y_KOORDINATA_DUB_ISKOPA As Double)

		' Hold xdata items 1 to 6 of the text being examined. They are declared outside the loops,
		' so a text whose buffer is shorter keeps the values read from the previous text.
		Dim ww_DUBINA_PREKOPA_1 As String = "0"
		Dim ww_DUBINA_PREKOPA_2 As String = "0"
		Dim ww_DUBINA_PREKOPA_3 As String = "0"
		Dim ww_DUBINA_PREKOPA_4 As String = "0"
		Dim ww_DUBINA_PREKOPA_5 As String = "0"
		Dim ww_DUBINA_PREKOPA_6 As String = "0"

		' dohvat dokumenta i baze 
		Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = doc.Database
		Using trans As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
			Dim blockSelIds As New ObjectIdCollection
			' The filter entries are ANDed, so a block must be named ESSO_KT and carry xdata for
			' both lejer_r & "_P" and oib_r.
			Dim FiltriraniTipoviEntiteta(2) As TypedValue
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.BlockName, "ESSO_KT"), 0)
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, lejer_r & "_P"), 1)
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_r), 2)
			Dim itemsFilter As New SelectionFilter(FiltriraniTipoviEntiteta)
			Dim mSelRez As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter)
			If (mSelRez.Status = PromptStatus.OK) Then
				Dim SSet As SelectionSet = mSelRez.Value
				blockSelIds = New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection(SSet.GetObjectIds())
				For Each blockSelId In blockSelIds
					Dim ent As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(blockSelId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
					Dim databaseBlockReferences As ZwSoft.ZwCAD.DatabaseServices.BlockReference = ent
					' Read under lejer_r, which the filter asked for, so a block on another layer
					' does not end the call.
					Dim ulazioIzlaz As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent.GetXDataForApplication(lejer_r & "_P")
					If ulazioIzlaz Is Nothing Then
						trans.Dispose()
						Return 0
					Else
						Dim selItemSet As New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection()
						Dim FiltriraniTipoviEntiteta1(2) As TypedValue
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.Start, "Text,"), 0)
						' Texts are matched by the layer of each found block, not by lejer_r, so
						' every block gathers the texts tagged for its own layer.
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, databaseBlockReferences.Layer & "_P"), 1)
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_r), 2)
						Dim itemsFilter1 As New SelectionFilter(FiltriraniTipoviEntiteta1)
						Dim mSelRez1 As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter1)
						If (mSelRez1.Status = PromptStatus.OK) Then
							Dim sSet1 As SelectionSet = mSelRez1.Value
							selItemSet = New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection(sSet1.GetObjectIds())
							For Each selItemId In selItemSet
								Dim ent1 As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(selItemId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
								Dim Tekst As ZwSoft.ZwCAD.DatabaseServices.DBText = ent1
								Dim mCounter1 As Integer = 0
								Dim ulazioIzlaz1 As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent1.GetXDataForApplication(databaseBlockReferences.Layer & "_P")
								If ulazioIzlaz1 Is Nothing Then
									trans.Dispose()
									Return 0
								Else

									' Item 0 is skipped because the buffer returned for one
									' application begins with that application's name entry.
									For Each itm As ZwSoft.ZwCAD.DatabaseServices.TypedValue In ulazioIzlaz1
										If mCounter1 = 1 Then ww_DUBINA_PREKOPA_1 = itm.Value.ToString()
										If mCounter1 = 2 Then ww_DUBINA_PREKOPA_2 = itm.Value.ToString()
										If mCounter1 = 3 Then ww_DUBINA_PREKOPA_3 = itm.Value.ToString()
										If mCounter1 = 4 Then ww_DUBINA_PREKOPA_4 = itm.Value.ToString()
										If mCounter1 = 5 Then ww_DUBINA_PREKOPA_5 = itm.Value.ToString()
										If mCounter1 = 6 Then ww_DUBINA_PREKOPA_6 = itm.Value.ToString()
										mCounter1 += 1
									Next

									' Converting 0.6 gives "0.6" or "0,6" depending on the current
									' culture, so the second character reveals the decimal
									' separator. The stored values are then rewritten to use it.
									Dim decimal_provjera As Double = 0.6
									If Mid(decimal_provjera.ToString, 2, 1) = "." Then
										ww_DUBINA_PREKOPA_1 = ww_DUBINA_PREKOPA_1.Replace(",", ".")
										ww_DUBINA_PREKOPA_2 = ww_DUBINA_PREKOPA_2.Replace(",", ".")
										ww_DUBINA_PREKOPA_3 = ww_DUBINA_PREKOPA_3.Replace(",", ".")
										ww_DUBINA_PREKOPA_4 = ww_DUBINA_PREKOPA_4.Replace(",", ".")
										ww_DUBINA_PREKOPA_5 = ww_DUBINA_PREKOPA_5.Replace(",", ".")
										ww_DUBINA_PREKOPA_6 = ww_DUBINA_PREKOPA_6.Replace(",", ".")
									End If
									If Mid(decimal_provjera.ToString, 2, 1) = "," Then
										ww_DUBINA_PREKOPA_1 = ww_DUBINA_PREKOPA_1.Replace(".", ",")
										ww_DUBINA_PREKOPA_2 = ww_DUBINA_PREKOPA_2.Replace(".", ",")
										ww_DUBINA_PREKOPA_3 = ww_DUBINA_PREKOPA_3.Replace(".", ",")
										ww_DUBINA_PREKOPA_4 = ww_DUBINA_PREKOPA_4.Replace(".", ",")
										ww_DUBINA_PREKOPA_5 = ww_DUBINA_PREKOPA_5.Replace(".", ",")
										ww_DUBINA_PREKOPA_6 = ww_DUBINA_PREKOPA_6.Replace(".", ",")
									End If
									' Only a text whose item 2 is exactly "TDIL" and whose item 1
									' equals oib_r is rewritten. Other texts found by the filter
									' are left as they are.
									If ww_DUBINA_PREKOPA_2 = "TDIL" And oib_r = ww_DUBINA_PREKOPA_1 Then
										' Assigning a Double to TextString converts it with the
										' current culture. The next line parses it back and
										' reformats it. For example, block Y 12.4 and
										' Y_KOORDINATA_DUB_ISKOPA 10.0 give "2.40", and the
										' reverse order gives "-2.40".
										Tekst.TextString = databaseBlockReferences.Position.Y - Y_KOORDINATA_DUB_ISKOPA
										Tekst.TextString = Format(CDbl(Tekst.TextString), "0.00")
									End If


								End If
							Next
						End If
					End If
				Next
			End If

			' Reached only when no early exit occurred, so all rewritten texts in this call are
			' saved together.
			trans.Commit()
			trans.Dispose()
		End Using
		Return 0

	End Function

	''' <summary>
	''' Same search and rewrite as PROMJENA_DUB_ISKOPA_L, but it changes only texts whose xdata item
	''' 2 is "TDID". Block, text and id matching, separator handling and the rollback on early exit
	''' are identical, and it also returns 0 on every path.
	''' </summary>
	Public Function PROMJENA_DUB_ISKOPA_D(ByVal oib_r As String, lejer_r As String, Y_KOORDINATA_DUB_ISKOPA As Double)

		Dim ww_DUBINA_PREKOPA_1 As String = "0"
		Dim ww_DUBINA_PREKOPA_2 As String = "0"
		Dim ww_DUBINA_PREKOPA_3 As String = "0"
		Dim ww_DUBINA_PREKOPA_4 As String = "0"
		Dim ww_DUBINA_PREKOPA_5 As String = "0"
		Dim ww_DUBINA_PREKOPA_6 As String = "0"

		' dohvat dokumenta i baze 
		Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = doc.Database
		Using trans As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
			Dim blockSelIds As New ObjectIdCollection
			Dim FiltriraniTipoviEntiteta(2) As TypedValue
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.BlockName, "ESSO_KT"), 0)
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, lejer_r & "_P"), 1)
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_r), 2)
			Dim itemsFilter As New SelectionFilter(FiltriraniTipoviEntiteta)
			Dim mSelRez As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter)
			If (mSelRez.Status = PromptStatus.OK) Then
				Dim SSet As SelectionSet = mSelRez.Value
				blockSelIds = New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection(SSet.GetObjectIds())
				For Each blockSelId In blockSelIds
					Dim ent As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(blockSelId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
					Dim databaseBlockReferences As ZwSoft.ZwCAD.DatabaseServices.BlockReference = ent
					Dim ulazioIzlaz As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent.GetXDataForApplication(lejer_r & "_P")
					' Leaving here discards the uncommitted transaction, so edits made earlier in
					' this call are lost.
					If ulazioIzlaz Is Nothing Then
						trans.Dispose()
						Return 0
					Else
						Dim selItemSet As New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection()
						Dim FiltriraniTipoviEntiteta1(2) As TypedValue
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.Start, "Text,"), 0)
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, databaseBlockReferences.Layer & "_P"), 1)
						FiltriraniTipoviEntiteta1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, oib_r), 2)
						Dim itemsFilter1 As New SelectionFilter(FiltriraniTipoviEntiteta1)
						Dim mSelRez1 As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter1)
						If (mSelRez1.Status = PromptStatus.OK) Then
							Dim sSet1 As SelectionSet = mSelRez1.Value
							selItemSet = New ZwSoft.ZwCAD.DatabaseServices.ObjectIdCollection(sSet1.GetObjectIds())
							For Each selItemId In selItemSet
								Dim ent1 As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(selItemId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
								Dim Tekst As ZwSoft.ZwCAD.DatabaseServices.DBText = ent1
								Dim mCounter1 As Integer = 0
								Dim ulazioIzlaz1 As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent1.GetXDataForApplication(databaseBlockReferences.Layer & "_P")
								' Same rollback as above, triggered by a text that lacks xdata
								' under its block's layer application.
								If ulazioIzlaz1 Is Nothing Then
									trans.Dispose()
									Return 0
								Else

									For Each itm As ZwSoft.ZwCAD.DatabaseServices.TypedValue In ulazioIzlaz1
										If mCounter1 = 1 Then ww_DUBINA_PREKOPA_1 = itm.Value.ToString()
										If mCounter1 = 2 Then ww_DUBINA_PREKOPA_2 = itm.Value.ToString()
										If mCounter1 = 3 Then ww_DUBINA_PREKOPA_3 = itm.Value.ToString()
										If mCounter1 = 4 Then ww_DUBINA_PREKOPA_4 = itm.Value.ToString()
										If mCounter1 = 5 Then ww_DUBINA_PREKOPA_5 = itm.Value.ToString()
										If mCounter1 = 6 Then ww_DUBINA_PREKOPA_6 = itm.Value.ToString()
										mCounter1 += 1
									Next

									Dim decimal_provjera As Double = 0.6


									If Mid(decimal_provjera.ToString, 2, 1) = "." Then
										ww_DUBINA_PREKOPA_1 = ww_DUBINA_PREKOPA_1.Replace(",", ".")
										ww_DUBINA_PREKOPA_2 = ww_DUBINA_PREKOPA_2.Replace(",", ".")
										ww_DUBINA_PREKOPA_3 = ww_DUBINA_PREKOPA_3.Replace(",", ".")
										ww_DUBINA_PREKOPA_4 = ww_DUBINA_PREKOPA_4.Replace(",", ".")
										ww_DUBINA_PREKOPA_5 = ww_DUBINA_PREKOPA_5.Replace(",", ".")
										ww_DUBINA_PREKOPA_6 = ww_DUBINA_PREKOPA_6.Replace(",", ".")
									End If
									If Mid(decimal_provjera.ToString, 2, 1) = "," Then
										ww_DUBINA_PREKOPA_1 = ww_DUBINA_PREKOPA_1.Replace(".", ",")
										ww_DUBINA_PREKOPA_2 = ww_DUBINA_PREKOPA_2.Replace(".", ",")
										ww_DUBINA_PREKOPA_3 = ww_DUBINA_PREKOPA_3.Replace(".", ",")
										ww_DUBINA_PREKOPA_4 = ww_DUBINA_PREKOPA_4.Replace(".", ",")
										ww_DUBINA_PREKOPA_5 = ww_DUBINA_PREKOPA_5.Replace(".", ",")
										ww_DUBINA_PREKOPA_6 = ww_DUBINA_PREKOPA_6.Replace(".", ",")
									End If
									' The value is written as Y difference with two decimals,
									' exactly as in the "TDIL" case.
									If ww_DUBINA_PREKOPA_2 = "TDID" And oib_r = ww_DUBINA_PREKOPA_1 Then
										Tekst.TextString = databaseBlockReferences.Position.Y - Y_KOORDINATA_DUB_ISKOPA
										Tekst.TextString = Format(CDbl(Tekst.TextString), "0.00")
									End If


								End If
							Next
						End If
					End If
				Next
			End If

			trans.Commit()
			trans.Dispose()
		End Using
		Return 0

	End Function

	''' <summary>
	''' Returns the id that follows oib_m_poslje in the semicolon-separated list kept in xdata item
	''' 1 of circles tagged "ElneVo_KANAL" &amp; broj_s. Every circle is scanned and later matches
	''' overwrite earlier ones, so the last match wins. The transaction only reads and is never
	''' committed.
	''' </summary>
	Public Function oib_cijevi_poslije(oib_m_poslje As String, broj_s As String) As String
		Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		Dim db As Database
		db = doc.Database
		' Returned unchanged when no circle is found, when the manhole id is not in any list, or
		' when it sits at the end that has no neighbour.
		Dim oib_c2 As String = "0ElneVo0"
		Using trans As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
			Dim blockSelIds As New ObjectIdCollection
			Dim FiltriraniTipoviEntiteta(1) As TypedValue
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
			' broj_s selects which channel's application name is filtered on, so each channel
			' keeps its own list.
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" & broj_s), 1)
			Dim itemsFilter As New SelectionFilter(FiltriraniTipoviEntiteta)
			Dim mSelRez As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter)
			If (mSelRez.Status = PromptStatus.OK) Then
				Dim SSet As SelectionSet = mSelRez.Value
				blockSelIds = New ObjectIdCollection(SSet.GetObjectIds())
				' Declared outside the loop, so a circle whose buffer has no item 1 reuses the
				' previous circle's list.
				Dim sirina_cijevi_s As String = ""
				For Each blockSelId In blockSelIds
					Dim ent As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(blockSelId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
					Dim mCounter As Integer = 0
					Dim ulazioIzlaz As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent.GetXDataForApplication("ElneVo_KANAL" & broj_s)
					If ulazioIzlaz Is Nothing Then
						trans.Dispose()
						Return oib_c2
					Else
						For Each itm As ZwSoft.ZwCAD.DatabaseServices.TypedValue In ulazioIzlaz
							' Only item 1 is taken; it holds the whole list as one string.
							If mCounter = 1 Then sirina_cijevi_s = itm.Value.ToString()

							mCounter += 1
						Next

						Dim oArray() As String
						oArray = sirina_cijevi_s.Split(";")

						For ii = 0 To UBound(oArray)

							' The last element is skipped because it has no successor. With the
							' list "A;B;C", id "B" returns "C", while id "C" leaves the default.
							If (ii <> UBound(oArray)) And oArray(ii) = oib_m_poslje Then
								oib_c2 = oArray(ii + 1)
							End If

						Next
					End If
				Next

			End If
		End Using
		Return oib_c2

	End Function


	''' <summary>
	''' Mirror of oib_cijevi_poslije that returns the id before oib_m_poslje in the same list. It
	''' follows the same circle filter, last-match-wins rule and default result when nothing is
	''' found.
	''' </summary>
	Public Function oib_cijevi_prije(oib_m_poslje As String, broj_s As String) As String

		Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		Dim db As Database
		db = doc.Database
		Dim oib_c2 As String = "0ElneVo0"
		Using trans As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
			Dim blockSelIds As New ObjectIdCollection
			Dim FiltriraniTipoviEntiteta(1) As TypedValue
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
			FiltriraniTipoviEntiteta.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ElneVo_KANAL" & broj_s), 1)
			Dim itemsFilter As New SelectionFilter(FiltriraniTipoviEntiteta)
			Dim mSelRez As PromptSelectionResult = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(itemsFilter)
			If (mSelRez.Status = PromptStatus.OK) Then
				Dim SSet As SelectionSet = mSelRez.Value
				blockSelIds = New ObjectIdCollection(SSet.GetObjectIds())
				Dim sirina_cijevi_s As String = ""
				For Each blockSelId In blockSelIds
					Dim ent As ZwSoft.ZwCAD.DatabaseServices.Entity = trans.GetObject(blockSelId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
					Dim mCounter As Integer = 0
					Dim ulazioIzlaz As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = ent.GetXDataForApplication("ElneVo_KANAL" & broj_s)
					' Reached only if a selected circle has no xdata for the channel application,
					' and then the default is returned.
					If ulazioIzlaz Is Nothing Then
						trans.Dispose()
						Return oib_c2
					Else
						For Each itm As ZwSoft.ZwCAD.DatabaseServices.TypedValue In ulazioIzlaz
							If mCounter = 1 Then sirina_cijevi_s = itm.Value.ToString()

							mCounter += 1
						Next

						Dim oArray() As String
						oArray = sirina_cijevi_s.Split(";")

						For ii = 0 To UBound(oArray)
							' The first element is skipped because it has no predecessor. With the
							' list "A;B;C", id "B" returns "A", while id "A" leaves the default.
							If (ii <> 0) And oArray(ii) = oib_m_poslje Then
								oib_c2 = oArray(ii - 1)
							End If
						Next
					End If
				Next

			End If
		End Using
		Return oib_c2

	End Function

End Module
