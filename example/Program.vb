' Example: does SolidWorks' part in loading the add-in, with the stand-in SldWorks of the
' revision given on the command line (such as 31.1.0).
Imports FenleLix
Imports SolidWorks.Interop.sldworks

Module Program
    Sub Main(ByVal args As String())
        SwAddin.RegisterFunction(GetType(SwAddin))
        Dim addin As New SwAddin()
        If addin.ConnectToSW(New SldWorks(args(0)), 1) Then
            Console.WriteLine("The add-in loaded.")
            addin.DisconnectFromSW()
        Else
            Console.WriteLine("The add-in did not load.")
        End If
    End Sub
End Module
