' Stand-in for ZwCAD's DatabaseServices (not ZwCAD itself): an in-memory drawing with the members
' the plug-in calls, so that its code runs here without the host program.
Imports System.Reflection
Imports ZwSoft.ZwCAD.Geometry

Namespace ZwSoft.ZwCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum DxfCode
        [Operator] = -4
        Start = 0
        BlockName = 2
        LayerName = 8
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
    End Enum

    ''' <summary>
    ''' Lacks the public enum's TextBase (0) and TextTop (3), so a new DBText's VerticalMode is 0
    ''' with no name here, where ZwCAD calls that value TextBase.
    ''' </summary>
    Public Enum TextVerticalMode
        TextBottom = 1
        TextVerticalMid = 2
    End Enum

    Public Structure ObjectId
        Friend ReadOnly Broj As Long
        Friend Sub New(broj As Long)
            Me.Broj = broj
        End Sub
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Broj = 0
            End Get
        End Property
    End Structure

    Public Class ObjectIdCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly stavke As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            stavke.AddRange(ids)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return stavke.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return stavke.GetEnumerator()
        End Function
    End Class

    Public Structure TypedValue
        Public ReadOnly TypeCode As Integer
        Public ReadOnly Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = typeCode
            Me.Value = value
        End Sub
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue)
        Private ReadOnly stavke As New List(Of TypedValue)
        Public Sub New(ParamArray vrijednosti As TypedValue())
            stavke.AddRange(vrijednosti)
        End Sub
        Public Function AsArray() As TypedValue()
            Return stavke.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(stavke)
        End Function
        Private Function GetEnumerator1() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return stavke.GetEnumerator()
        End Function
        Private Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
            Return stavke.GetEnumerator()
        End Function
    End Class

    Public Class ResultBufferEnumerator
        Implements IEnumerator(Of TypedValue)
        Private ReadOnly stavke As List(Of TypedValue)
        Private polozaj As Integer = -1
        Friend Sub New(stavke As List(Of TypedValue))
            Me.stavke = stavke
        End Sub
        Public ReadOnly Property Current As TypedValue Implements IEnumerator(Of TypedValue).Current
            Get
                Return stavke(polozaj)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return stavke(polozaj)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            polozaj += 1
            Return polozaj < stavke.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            polozaj = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Every object of the drawing; a transaction copies all of them to undo itself.</summary>
    Public MustInherit Class DBObject
        Implements IDisposable
        Private idBroj As Long
        Private baza As Database

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return New ObjectId(idBroj)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return baza
            End Get
        End Property
        Friend Sub Upisi(db As Database, broj As Long)
            baza = db
            idBroj = broj
        End Sub
        ''' <summary>
        ''' Does nothing in this stub. ZwCAD switches an object opened for read to write here, but
        ''' since GetObject ignores the mode, every object is already writable.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>A copy whose own lists are new, so later changes of this object leave it as it was.</summary>
        Friend Overridable Function Kopija() As DBObject
            Return CType(MemberwiseClone(), DBObject)
        End Function

        ''' <summary>Takes back every field of a copy made by Kopija.</summary>
        Friend Sub Vrati(kopija As DBObject)
            Dim tip As Type = [GetType]()
            While tip IsNot Nothing
                For Each polje In tip.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    polje.SetValue(Me, polje.GetValue(kopija))
                Next
                tip = tip.BaseType
            End While
        End Sub
    End Class

    Public Class Entity
        Inherits DBObject
        Private xpodaci As New List(Of TypedValue())
        Public Property Layer As String = "0"
        Public Property Visible As Boolean = True
        Public Property ColorIndex As Integer = 256

        ''' <summary>
        ''' The database argument is ignored and the values are fixed: layer "0" and colour ByLayer
        ''' (256). ZwCAD takes the drawing's current layer and colour instead.
        ''' </summary>
        Public Sub SetDatabaseDefaults(db As Database)
            Layer = "0"
            ColorIndex = 256
        End Sub

        ''' <summary>DXF name of the type, as SelectionFilter's DxfCode.Start compares it.</summary>
        Public Overridable ReadOnly Property DxfIme As String
            Get
                Return ""
            End Get
        End Property

        Public Function GetXDataForApplication(aplikacija As String) As ResultBuffer
            Dim skupina = xpodaci.Find(Function(s) String.Equals(CStr(s(0).Value), aplikacija, StringComparison.OrdinalIgnoreCase))
            If skupina Is Nothing Then Return Nothing
            Return New ResultBuffer(skupina)
        End Function

        ''' <summary>Reading gives every application's xdata; setting replaces only the applications
        ''' the buffer names (each 1001 item starts one).</summary>
        Public Property XData As ResultBuffer
            Get
                If xpodaci.Count = 0 Then Return Nothing
                Return New ResultBuffer(xpodaci.SelectMany(Function(s) s).ToArray())
            End Get
            Set(vrijednost As ResultBuffer)
                Dim skupina As List(Of TypedValue) = Nothing
                For Each tv In vrijednost.AsArray().Concat({New TypedValue(DxfCode.ExtendedDataRegAppName, Nothing)})
                    If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                        If skupina IsNot Nothing Then
                            Dim ime = CStr(skupina(0).Value)
                            Dim mjesto = xpodaci.FindIndex(Function(s) String.Equals(CStr(s(0).Value), ime, StringComparison.OrdinalIgnoreCase))
                            If mjesto >= 0 Then xpodaci(mjesto) = skupina.ToArray() Else xpodaci.Add(skupina.ToArray())
                        End If
                        skupina = New List(Of TypedValue) From {tv}
                    ElseIf skupina IsNot Nothing Then
                        skupina.Add(tv)
                    End If
                Next
            End Set
        End Property

        ''' <summary>Names of the applications this entity has xdata for.</summary>
        Public ReadOnly Property XDataAplikacije As IEnumerable(Of String)
            Get
                Return xpodaci.Select(Function(s) CStr(s(0).Value)).ToList()
            End Get
        End Property

        Friend Overrides Function Kopija() As DBObject
            Dim k = CType(MyBase.Kopija(), Entity)
            k.xpodaci = New List(Of TypedValue())(xpodaci)
            Return k
        End Function
    End Class

    Public Class Line
        Inherits Entity
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pocetak As Point3d, kraj As Point3d)
            StartPoint = pocetak
            EndPoint = kraj
        End Sub
        Public Overrides ReadOnly Property DxfIme As String
            Get
                Return "LINE"
            End Get
        End Property
    End Class

    Public Class Circle
        Inherits Entity
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Overrides ReadOnly Property DxfIme As String
            Get
                Return "CIRCLE"
            End Get
        End Property
    End Class

    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 0.2
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode
        Public Overrides ReadOnly Property DxfIme As String
            Get
                Return "TEXT"
            End Get
        End Property
    End Class

    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property Name As String = ""
        Public Overrides ReadOnly Property DxfIme As String
            Get
                Return "INSERT"
            End Get
        End Property
    End Class

    Public Class BlockTableRecord
        Inherits DBObject
        Public Const ModelSpace As String = "*Model_Space"
        Private popis As New List(Of ObjectId)

        ''' <summary>
        ''' An entity that already has an id is not given a new one, but its id is still added to
        ''' the list a second time. ZwCAD throws eAlreadyInDb instead.
        ''' </summary>
        Public Function AppendEntity(ent As Entity) As ObjectId
            Database.Dodaj(ent)
            popis.Add(ent.ObjectId)
            Return ent.ObjectId
        End Function

        Public ReadOnly Property Clanovi As IList(Of ObjectId)
            Get
                Return popis.AsReadOnly()
            End Get
        End Property

        Friend Overrides Function Kopija() As DBObject
            Dim k = CType(MyBase.Kopija(), BlockTableRecord)
            k.popis = New List(Of ObjectId)(popis)
            Return k
        End Function
    End Class

    Public Class BlockTable
        Inherits DBObject
        Friend ModelSpaceId As ObjectId
        Default Public ReadOnly Property Item(ime As String) As ObjectId
            Get
                ' Only model space is known here, so any other name, paper space included, throws
                ' ArgumentException. ZwCAD looks the name up among all block table records.
                If String.Equals(ime, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then Return ModelSpaceId
                Throw New ArgumentException("eKeyNotFound: " & ime)
            End Get
        End Property
    End Class

    Public Class RegAppTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class RegAppTable
        Inherits DBObject
        Private imena As New List(Of String)
        Public Function Has(ime As String) As Boolean
            Return imena.Exists(Function(i) String.Equals(i, ime, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Add(zapis As RegAppTableRecord) As ObjectId
            ' A name that is already there is skipped silently, and the record is never put into
            ' the drawing, so the id returned is null unless the record already had one. ZwCAD
            ' throws on a duplicate name and returns the new record's id.
            If Not Has(zapis.Name) Then imena.Add(zapis.Name)
            Return zapis.ObjectId
        End Function
        Friend Overrides Function Kopija() As DBObject
            Dim k = CType(MyBase.Kopija(), RegAppTable)
            k.imena = New List(Of String)(imena)
            Return k
        End Function
    End Class

    Public Class Transaction
        Implements IDisposable
        Private ReadOnly upravitelj As TransactionManager
        Private ReadOnly snimka As Dictionary(Of Long, DBObject)
        Private zavrsena As Boolean

        Friend Sub New(upravitelj As TransactionManager, snimka As Dictionary(Of Long, DBObject))
            Me.upravitelj = upravitelj
            Me.snimka = snimka
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            ' The mode is ignored and the object's own instance is returned. ZwCAD throws when an
            ' object opened ForRead is then changed.
            Return upravitelj.Baza.Objekt(id)
        End Function


        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            ' The add argument is ignored. ZwCAD uses false to take the object back out of the
            ' transaction.
            If obj.ObjectId.IsNull Then upravitelj.Baza.Dodaj(obj)
        End Sub

        Public Sub Commit()
            If zavrsena Then Throw New InvalidOperationException("eNotTopTransaction")
            zavrsena = True
            upravitelj.Zavrsi(Me)
        End Sub

        ''' <summary>Without Commit this abandons the transaction: the drawing goes back to how it was at its start.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If zavrsena Then Return
            zavrsena = True
            upravitelj.Baza.Vrati(snimka)
            upravitelj.Zavrsi(Me)
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly Baza As Database
        Private ReadOnly otvorene As New List(Of Transaction)
        Friend Sub New(baza As Database)
            Me.Baza = baza
        End Sub
        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me, Baza.Snimi())
            otvorene.Add(tr)
            Return tr
        End Function
        Friend Sub Zavrsi(tr As Transaction)
            otvorene.Remove(tr)
        End Sub
    End Class

    Public Class Database
        Private ReadOnly objekti As New Dictionary(Of Long, DBObject)
        Private sljedeci As Long = 1
        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Private ReadOnly modelSpace As BlockTableRecord

        Public Sub New()
            TransactionManager = New TransactionManager(Me)
            Dim tablica As New BlockTable
            Dodaj(tablica)
            BlockTableId = tablica.ObjectId
            modelSpace = New BlockTableRecord
            Dodaj(modelSpace)
            tablica.ModelSpaceId = modelSpace.ObjectId
            Dim aplikacije As New RegAppTable
            Dodaj(aplikacije)
            RegAppTableId = aplikacije.ObjectId
        End Sub

        ''' <summary>Model space's entities in drawing order.</summary>
        Public ReadOnly Property Entiteti As IEnumerable(Of Entity)
            Get
                Return modelSpace.Clanovi.Where(Function(id) objekti.ContainsKey(id.Broj)).Select(Function(id) CType(objekti(id.Broj), Entity)).ToList()
            End Get
        End Property

        ''' <summary>Appends an entity to model space and registers its xdata's applications, outside any transaction.</summary>
        Public Sub DodajEntitet(ent As Entity)
            modelSpace.AppendEntity(ent)
            Dim tablica = CType(Objekt(RegAppTableId), RegAppTable)
            For Each aplikacija In ent.XDataAplikacije
                tablica.Add(New RegAppTableRecord With {.Name = aplikacija})
            Next
        End Sub

        Friend Sub Dodaj(obj As DBObject)
            If Not obj.ObjectId.IsNull Then Return
            obj.Upisi(Me, sljedeci)
            objekti(sljedeci) = obj
            sljedeci += 1
        End Sub

        Friend Function Objekt(id As ObjectId) As DBObject
            Dim obj As DBObject = Nothing
            If Not objekti.TryGetValue(id.Broj, obj) Then Throw New InvalidOperationException("eInvalidObjectId")
            Return obj
        End Function

        Friend Function Snimi() As Dictionary(Of Long, DBObject)
            Return objekti.ToDictionary(Function(p) p.Key, Function(p) p.Value.Kopija())
        End Function

        Friend Sub Vrati(snimka As Dictionary(Of Long, DBObject))
            For Each broj In objekti.Keys.ToList()
                If snimka.ContainsKey(broj) Then
                    objekti(broj).Vrati(snimka(broj))
                Else
                    objekti.Remove(broj)
                End If
            Next
        End Sub
    End Class

End Namespace
