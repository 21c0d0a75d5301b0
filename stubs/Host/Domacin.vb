' Stand-in for the ZwCAD host program (not ZwCAD itself). It does the host's part and no more:
'   Host.exe <drawing.dxf> <COMMAND> [plug-in.dll]
' opens the drawing (the DXF subset of ZwZamjena.Dxf), loads the plug-in (default: DorvoVia.dll
' beside this program), runs the shared method that carries CommandMethod(COMMAND), keeps the Windows
' Forms message loop going while the plug-in's forms are open, answers the editor's point prompts
' from standard input ("x,y"; an empty line cancels) and saves the drawing back when the last form
' has closed.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime

Module Domacin

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Uporaba: Host.exe <crtez.dxf> <NAREDBA> [dodatak.dll]")
            Return 2
        End If
        Dim crtez = Path.GetFullPath(args(0))
        Dim naredba = args(1)
        Dim dodatak = Path.GetFullPath(If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DorvoVia.dll")))

        Dim db = ZwZamjena.Dxf.Ucitaj(crtez)
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)
        Console.WriteLine("Crtež " & crtez & ": " & db.Entiteti.Count() & " entiteta.")

        Dim metoda = Assembly.LoadFrom(dodatak).GetTypes().
            SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static)).
            FirstOrDefault(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)().
                Any(Function(a) String.Equals(a.GlobalName, naredba, StringComparison.OrdinalIgnoreCase)))

        If metoda Is Nothing Then
            Console.WriteLine("Nepoznata naredba: " & naredba & " (dodatak " & Path.GetFileName(dodatak) & " nema naredbu tog imena).")
        Else
            AddHandler Application.ThreadException, Sub(s, e) Console.Error.WriteLine(e.Exception.ToString())
            Console.WriteLine("Naredba: " & naredba)
            metoda.Invoke(Nothing, Nothing)
            Do While Application.OpenForms.Cast(Of Form)().Any(Function(f) Not f.IsDisposed)
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        End If

        ZwZamjena.Dxf.Spremi(db, crtez)
        Console.WriteLine("Crtež spremljen: " & db.Entiteti.Count() & " entiteta.")
        Return 0
    End Function

End Module
