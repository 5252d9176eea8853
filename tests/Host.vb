Imports System.Reflection
Imports System.Windows.Forms
Imports Inventor

' The message boxes are modal, so the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Loads the add-ins as the stand-in program does, and reads the message boxes that they show.
Module Host

    ' A new host where the add-in was unregistered and is then loaded, so that the load is its first.
    Function FirstLoad(ByVal addIn As Type, Optional ByVal style As InterfaceStyleEnum = InterfaceStyleEnum.kRibbonInterface,
                       Optional ByVal shown As List(Of String) = Nothing) As Inventor.Application
        Dim app As New Inventor.Application(style)
        Dim texts = Boxes(Sub()
                              Program.LoadAddIns(app, addIn.Assembly, True)
                              Program.LoadAddIns(app, addIn.Assembly, False)
                          End Sub)
        shown?.AddRange(texts)
        Return app
    End Function

    ' Runs the action and returns the texts of the message boxes that it showed, closing each.
    Function Boxes(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each box In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ' An OLE picture's width in pixels, from HIMETRIC.
    Function Pixels(ByVal icon As Object) As Integer
        Return CInt(Math.Round(CType(icon, stdole.IPictureDisp).Width * 96 / 2540))
    End Function

End Module
