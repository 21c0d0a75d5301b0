' Stand-in for ZwCAD's EditorInput (not ZwCAD itself): selection by filter over the in-memory drawing,
' and point prompts answered from a text stream ("x,y" a line; an empty line or the end cancels).
Imports System.Globalization
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.GraphicsInterface

Namespace ZwSoft.ZwCAD.EditorInput

    ''' <summary>
    ''' Only these three members exist here, while ZwCAD's PromptStatus also has others such as None
    ''' and Keyword.
    ''' </summary>
    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        OK = 5100
    End Enum

    ''' <summary>
    ''' NoChange, which is 1 in ZwCAD, is missing, so a sampler here can report only OK or Cancel.
    ''' </summary>
    Public Enum SamplerStatus
        OK = 0
        Cancel = 2
    End Enum

    Public Class SelectionFilter
        Public ReadOnly Property Vrijednosti As TypedValue()
        Public Sub New(vrijednosti As TypedValue())
            Me.Vrijednosti = vrijednosti
        End Sub
    End Class

    Public Class SelectionSet
        Private ReadOnly ids As ObjectId()
        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return CType(ids.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Friend Sub New(status As PromptStatus)
            Me.Status = status
        End Sub
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, value As Point3d)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Public Property Message As String = ""
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class JigPrompts
        Private ReadOnly urednik As Editor
        Friend Sub New(urednik As Editor)
            Me.urednik = urednik
        End Sub
        Public Function AcquirePoint(opcije As JigPromptPointOptions) As PromptPointResult
            Return urednik.GetPoint(opcije.Message)
        End Function
    End Class

    Public MustInherit Class Jig
        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Friend Function Uzorak(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig
        Protected MustOverride Function WorldDraw(draw As WorldDraw) As Boolean
    End Class

    Public Class Editor
        ''' <summary>Where point prompts are answered from; the host leaves standard input, a test sets its own.</summary>
        Public Shared Property Ulaz As IO.TextReader = Console.In

        Private ReadOnly dokument As Document
        Friend Sub New(dokument As Document)
            Me.dokument = dokument
        End Sub

        Public Function GetPoint(poruka As String) As PromptPointResult
            Console.WriteLine(poruka)
            Dim red = Ulaz.ReadLine()
            Dim dijelovi = If(red, "").Split(","c)
            Dim x, y As Double
            ' A line that is not two invariant-culture numbers also gives Cancel here instead of
            ' being asked again as in ZwCAD, and Z is always 0.
            If dijelovi.Length < 2 OrElse Not Double.TryParse(dijelovi(0), NumberStyles.Float, CultureInfo.InvariantCulture, x) _
                OrElse Not Double.TryParse(dijelovi(1), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then
                Return New PromptPointResult(PromptStatus.Cancel, Point3d.Origin)
            End If
            Return New PromptPointResult(PromptStatus.OK, New Point3d(x, y, 0))
        End Function

        ''' <summary>Asks the jig for its input once; there is no screen to drag on.</summary>
        Public Function Drag(jig As Jig) As PromptResult
            If jig.Uzorak(New JigPrompts(Me)) = SamplerStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel)
            Return New PromptResult(PromptStatus.OK)
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim ids = dokument.Database.Entiteti.Where(Function(ent) Odgovara(ent, filter.Vrijednosti)).Select(Function(ent) ent.ObjectId).ToArray()
            If ids.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        ''' <summary>All conditions hold (-4 "&lt;or" ... "or&gt;" groups: any one of them).</summary>
        Private Shared Function Odgovara(ent As Entity, uvjeti As TypedValue()) As Boolean
            Dim i As Integer = 0
            Return Skupina(ent, uvjeti, i, False)
        End Function

        Private Shared Function Skupina(ent As Entity, uvjeti As TypedValue(), ByRef i As Integer, ili As Boolean) As Boolean
            Dim rezultati As New List(Of Boolean)
            While i < uvjeti.Length
                Dim tv = uvjeti(i)
                i += 1
                If tv.TypeCode = DxfCode.Operator Then
                    Dim op = CStr(tv.Value).Trim().ToLowerInvariant()
                    ' Any opener other than "<or" combines its group as AND, so "<not" and "<xor"
                    ' neither negate nor exclude as they do in ZwCAD.
                    If op.StartsWith("<") Then
                        rezultati.Add(Skupina(ent, uvjeti, i, op = "<or"))
                    Else
                        Exit While
                    End If
                Else
                    rezultati.Add(Uvjet(ent, tv))
                End If
            End While
            Return If(ili, rezultati.Any(Function(r) r), rezultati.All(Function(r) r))
        End Function

        Private Shared Function Uvjet(ent As Entity, tv As TypedValue) As Boolean
            Dim vrijednost = CStr(tv.Value)
            ' Only these four codes are handled and any other throws. Type, layer and block names
            ' are compared literally, ignoring case, so wildcard patterns that ZwCAD filters
            ' accept are not expanded.
            Select Case tv.TypeCode
                Case DxfCode.Start
                    Return vrijednost.Split(","c).Any(Function(t) String.Equals(t.Trim(), ent.DxfIme, StringComparison.OrdinalIgnoreCase))
                Case DxfCode.LayerName
                    Return String.Equals(vrijednost, ent.Layer, StringComparison.OrdinalIgnoreCase)
                Case DxfCode.BlockName
                    Dim blok = TryCast(ent, BlockReference)
                    Return blok IsNot Nothing AndAlso String.Equals(vrijednost, blok.Name, StringComparison.OrdinalIgnoreCase)
                Case DxfCode.ExtendedDataRegAppName
                    Return ent.GetXDataForApplication(vrijednost) IsNot Nothing
            End Select
            Throw New NotSupportedException("eInvalidFilter: " & tv.TypeCode)
        End Function
    End Class

End Namespace

Namespace ZwSoft.ZwCAD.GraphicsInterface

    ''' <summary>What a jig draws on; nothing is drawn here.</summary>
    Public Class WorldDraw
    End Class

End Namespace
