' Creates a Windows application manifest beside an executable when none exists yet, and switches
' button-style controls on a form to the system flat style. The manifest declares a dependency on
' version 6 of the Windows common controls. The flat-style routine walks the control tree
' recursively. It is started once with bFirstRun set and the form supplied, and then calls itself
' on each child.
Namespace EvdaLia
Public Class CreateManifest

    Public Function WriteManifestIfMissing(ByVal FullAppExeNameAndPath As String) As Boolean

        Dim strAppFileName As String
        Dim strLastBit As String
        Dim strManifestFileName As String

        'drill down to get at file name only
        Dim loc As Integer = FullAppExeNameAndPath.LastIndexOf("\")

        loc = loc + 1
        strAppFileName = FullAppExeNameAndPath.Substring(loc, FullAppExeNameAndPath.Length - loc)

        strLastBit = ".manifest"
        ' The manifest goes beside the executable, in the folder the path names.
        strManifestFileName = FullAppExeNameAndPath.Substring(0, loc) & strAppFileName & strLastBit
        ' An existing manifest is never overwritten; True is returned only when a new file is
        ' written.
        If System.IO.File.Exists(strManifestFileName) = False Then
            ' The fixed file number 1 must not already be open elsewhere, or FileOpen fails.
            FileOpen(1, strManifestFileName, OpenMode.Binary)
            FilePut(1, "<?xml version='1.0' encoding='UTF-8' standalone='yes'?>" & Environment.NewLine)
            FilePut(1, "<assembly xmlns='urn:schemas-microsoft-com:asm.v1' manifestVersion='1.0'>" & Environment.NewLine)
            FilePut(1, "<assemblyIdentity version='1.0.0.0' processorArchitecture='X86' name='zx.exe' type='win32' />" & Environment.NewLine)
            FilePut(1, "<description>zxapplication</description>" & Environment.NewLine)

            'have to make this dependency
            FilePut(1, "<dependency>" & Environment.NewLine)
            FilePut(1, "<dependentAssembly>" & Environment.NewLine)
            FilePut(1, "<assemblyIdentity type='win32' name='Microsoft.Windows.Common-Controls' version='6.0.0.0' processorArchitecture='X86' publicKeyToken='6595b64144ccf1df' language='*' />" & Environment.NewLine)
            FilePut(1, "</dependentAssembly>" & Environment.NewLine)
            FilePut(1, "</dependency>" & Environment.NewLine)
            FilePut(1, "</assembly>" & Environment.NewLine)
            FileClose(1)
            Return True
        End If
        Return False
    End Function

    Overloads Sub SetControlsToFlatStyle(ByVal ccontrol As Control, Optional ByVal CallingForm As Form = Nothing, Optional ByVal bFirstRun As Boolean = False)

        Dim intCtrlIndex As Integer
        ' On the first run, CallingForm must not be Nothing, and ccontrol is ignored in this
        ' branch.
        If bFirstRun = True Then
            For intCtrlIndex = 0 To CallingForm.Controls.Count - 1
                ' Only controls whose immediate base type is ButtonBase match, so further-derived
                ' subclasses are left unchanged.
                If CallingForm.Controls(intCtrlIndex).GetType.BaseType Is GetType(System.Windows.Forms.ButtonBase) Then
                    DirectCast(CallingForm.Controls(intCtrlIndex), ButtonBase).FlatStyle = FlatStyle.System
                End If
                SetControlsToFlatStyle(CallingForm.Controls(intCtrlIndex))
            Next
        Else
            For intCtrlIndex = 0 To ccontrol.Controls.Count - 1
                If ccontrol.Controls(intCtrlIndex).GetType.BaseType Is GetType(System.Windows.Forms.ButtonBase) Then
                    DirectCast(ccontrol.Controls(intCtrlIndex), ButtonBase).FlatStyle = FlatStyle.System
                End If
                ' The loop runs only when ccontrol has children, so this test always holds inside
                ' it. Leaf controls end the recursion because their loop never runs.
                If ccontrol.HasChildren = True Then
                    SetControlsToFlatStyle(ccontrol.Controls(intCtrlIndex))
                End If
            Next
        End If
    End Sub
End Class
End Namespace
