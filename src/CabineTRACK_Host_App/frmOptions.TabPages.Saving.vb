' Validates, saves and navigates the pages of the options form. ValidateAndSave checks fields in a
' fixed order through _formValidator. On the first failure it shows a message, brings the form's
' page back with the same call SelectTab uses to show a page, moves to the failing control and
' returns a flag read from PayloadReader. SaveSettings copies each control's value into
' App.Configuration and then makes one final call on it. The two SelectTab overloads map a button
' to a page by a built name, or a page to a button by its title, and keep _currentTab in step with
' the shown page.
Imports System.Drawing
Imports System.Windows.Forms
Imports RenleTro.Windows.Forms
Imports RenleTro.CabineTRACK
Imports RenleTro.CabineTRACK.CWS
Imports RenleTro.CabineTRACK.AWC
Imports System.Runtime.InteropServices
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.CabineTRACK.FSP.PLS
Imports RenleTro.NAAP
Imports App.Holders

Namespace CabineTRACK_Host_App
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Validate values for this form
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ValidateAndSave() As Boolean

        ' Every branch that ends the method assigns blnRet from a PayloadReader value rather than
        ' a literal, so the outcome the caller sees depends on those stored integers.
        Dim blnRet As Boolean

        ' Checks stop at the first control that fails. Each failure repeats the same four steps: a
        ' message through ObjectHolder142 with StringTable text, the page call on
        ' InstanceHolder263, FirFoyer on that control, then the return flag.
        If Not ControlValidator.Invoke(_formValidator, InstanceHolder1124.Invoke(Me)) Then
            Dim result As DialogResult = ObjectHolder142.Execute(StringTable.ReadString(18115), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7716), PayloadReader.ReadInt32At(7720))
            InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
            FirFoyer.Invoke(InstanceHolder1124.Invoke(Me))
            ' Whether this flag comes out True or False depends on the stored integer, not on the
            ' code.
            blnRet = PayloadReader.ReadInt32At(7724) <> 0
        ElseIf Not ControlValidator.Invoke(_formValidator, PathTabKey.Invoke(Me)) Then
            ObjectHolder142.Execute(StringTable.ReadString(18207), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7728), PayloadReader.ReadInt32At(7732))
            InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
            FirFoyer.Invoke(PathTabKey.Invoke(Me))
            blnRet = PayloadReader.ReadInt32At(7736) <> 0
        Else
            ' The two controls below are validated only while the CheckBoxKey box reports enabled.
            ' Otherwise both are skipped and checking goes straight to the SQL comparison.
            If IsEnabledCheck.Invoke(CheckBoxKey.Invoke(Me)) Then
                If Not ControlValidator.Invoke(_formValidator, ObjectHolder047.Invoke(Me)) Then
                    Dim result As DialogResult = ObjectHolder142.Execute(StringTable.ReadString(18290), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7740), PayloadReader.ReadInt32At(7744))
                    InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                    FirFoyer.Invoke(ObjectHolder047.Invoke(Me))
                    blnRet = PayloadReader.ReadInt32At(7748) <> 0
                    Return blnRet
                End If
                If Not ControlValidator.Invoke(_formValidator, InstanceHolder772.Invoke(Me)) Then
                    Dim result As DialogResult = ObjectHolder142.Execute(StringTable.ReadString(18415), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7752), PayloadReader.ReadInt32At(7756))
                    InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                    FirFoyer.Invoke(InstanceHolder772.Invoke(Me))
                    blnRet = PayloadReader.ReadInt32At(7760) <> 0
                    Return blnRet
                End If
            End If
            ' Compares _primaryPath with a freshly built SQL connection string. A nonzero result
            ' triggers a second prompt through InstanceHolder303. An answer that differs from the
            ' PayloadReader value it is tested against aborts the save: the page is shown again
            ' and focus goes to the first control checked at the top, not to a connection field.
            If InstanceHolder844.Execute(_primaryPath, BuildSqlConnectionString(), PayloadReader.ReadInt32At(7764) <> 0) <> 0 Then
                If InstanceHolder303.Execute(StringTable.ReadString(18542), StringTable.ReadString(18740), PayloadReader.ReadInt32At(7768), PayloadReader.ReadInt32At(7772), PayloadReader.ReadInt32At(7776), PayloadReader.ReadInt32At(7780)) <> PayloadReader.ReadInt32At(7784) Then
                    InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                    FirFoyer.Invoke(InstanceHolder1124.Invoke(Me))
                    blnRet = PayloadReader.ReadInt32At(7788) <> 0
                    Return blnRet
                End If
            End If
            ' Reached only when the earlier checks passed and the SQL comparison returned zero or
            ' its prompt matched. These three controls are checked in order, and the first failure
            ' wins.
            If Not ControlValidator.Invoke(_formValidator, InstanceHolder09.Invoke(Me)) Then
                Dim result As DialogResult = ObjectHolder142.Execute(StringTable.ReadString(18761), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7792), PayloadReader.ReadInt32At(7796))
                InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                FirFoyer.Invoke(InstanceHolder09.Invoke(Me))
                blnRet = PayloadReader.ReadInt32At(7800) <> 0
            ElseIf Not ControlValidator.Invoke(_formValidator, InstanceHolder8.Invoke(Me)) Then
                Dim result As DialogResult = ObjectHolder142.Execute(StringTable.ReadString(18812), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7804), PayloadReader.ReadInt32At(7808))
                InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                FirFoyer.Invoke(InstanceHolder8.Invoke(Me))
                blnRet = PayloadReader.ReadInt32At(7812) <> 0
            ElseIf Not ControlValidator.Invoke(_formValidator, FifthPathKey.Invoke(Me)) Then
                ObjectHolder142.Execute(StringTable.ReadString(18881), StringTable.ReadString(18190), PayloadReader.ReadInt32At(7816), PayloadReader.ReadInt32At(7820))
                InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                FirFoyer.Invoke(FifthPathKey.Invoke(Me))
                blnRet = PayloadReader.ReadInt32At(7824) <> 0
            Else
                ' Same comparison and prompt as above, this time for _odbcConnectionString against
                ' BuildOdbcConnectionString. On abort, focus returns to the InstanceHolder09
                ' control.
                If InstanceHolder844.Execute(_odbcConnectionString, BuildOdbcConnectionString(), PayloadReader.ReadInt32At(7828) <> 0) <> 0 Then
                    If InstanceHolder303.Execute(StringTable.ReadString(18952), StringTable.ReadString(18740), PayloadReader.ReadInt32At(7832), PayloadReader.ReadInt32At(7836), PayloadReader.ReadInt32At(7840), PayloadReader.ReadInt32At(7844)) <> PayloadReader.ReadInt32At(7848) Then
                        InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), BastionBridge.Invoke(InstanceHolder824.Invoke(InstanceHolder263.Invoke(Me)), StringTable.ReadString(16404)))
                        FirFoyer.Invoke(InstanceHolder09.Invoke(Me))
                        blnRet = PayloadReader.ReadInt32At(7852) <> 0
                        Return blnRet
                    End If
                End If
                ' Success path: every check passed and any ODBC prompt matched.
                blnRet = PayloadReader.ReadInt32At(7856) <> 0
            End If
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' Save all options settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveSettings()

        ' Each setter takes one control's current value, via IsEnabledCheck for check boxes and
        ' InstanceHolder24 for the others.
        HemlockHearth.Invoke(App.Configuration, IsEnabledCheck.Invoke(InstanceHolder1283.Invoke(Me)))
        ConfigWriterB.Invoke(App.Configuration, InstanceHolder24.Invoke(InstanceHolder1124.Invoke(Me)))
        QuinceQuarry.Invoke(App.Configuration, InstanceHolder24.Invoke(PathTabKey.Invoke(Me)))
        ' The stored flag is True when the check box state, mapped to 1 or 0, equals the
        ' PayloadReader value. For example, a checked box gives 1, so the flag is True only if
        ' that value is 1.
        SingletonHolder019.Invoke(App.Configuration, If(IsEnabledCheck.Invoke(CheckBoxKey.Invoke(Me)), 1, 0) = PayloadReader.ReadInt32At(7860))
        ' When CedarwoodCrypt returns True for the configuration, the two fields validated under
        ' the check box are stored as empty strings instead of their control values.
        If CedarwoodCrypt.Invoke(App.Configuration) Then
            InstanceHolder1492.Invoke(App.Configuration, "")
            SingletonHolder127.Invoke(App.Configuration, "")
        Else
            InstanceHolder1492.Invoke(App.Configuration, InstanceHolder24.Invoke(ObjectHolder047.Invoke(Me)))
            SingletonHolder127.Invoke(App.Configuration, InstanceHolder24.Invoke(InstanceHolder772.Invoke(Me)))
        End If
        ThirdPathWriter.Invoke(App.Configuration, InstanceHolder24.Invoke(InstanceHolder09.Invoke(Me)))
        InstanceHolder393.Invoke(App.Configuration, InstanceHolder24.Invoke(InstanceHolder8.Invoke(Me)))
        InstanceHolder225.Invoke(App.Configuration, InstanceHolder24.Invoke(FifthPathKey.Invoke(Me)))
        ' Called once after every setter, so it acts on the full set of new values.
        InstanceHolder432.Invoke(App.Configuration)

    End Sub

    ''' <summary>
    ''' Show the tab page that belongs to a button
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectTab(ByVal btnTab As Button)

        ' A Nothing button leaves the current page unchanged.
        If btnTab IsNot Nothing Then
            ' The page name is built from a StringTable text and a part of the button's value
            ' taken through InstanceHolder813. TryCast yields Nothing when no control has that
            ' name or the control isn't a TabPage, and the overload then ignores it.
            Dim pagSelected As TabPage = TryCast(FindControlByName(InstanceHolder263.Invoke(Me), SingletonHolder125.Execute(StringTable.ReadString(19152), InstanceHolder813.Invoke(ButtonAccessor.Invoke(btnTab), PayloadReader.ReadInt32At(7864)))), TabPage)
            SelectTab(pagSelected, btnTab)
        End If

    End Sub

    ''' <summary>
    ''' Show a tab page and mark its button
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectTab(ByVal pagSelected As TabPage, ByVal btnTab As Button)

        If pagSelected IsNot Nothing Then
            ' Selecting the page already held in _currentTab does nothing, so the
            ' InstanceHolder123 update below is skipped as well.
            If Not InstanceHolder1103.Invoke(pagSelected, _currentTab) Then
                InstanceHolder1044.Invoke(InstanceHolder263.Invoke(Me), pagSelected)
                _currentTab = pagSelected
                ' Callers that start from a page pass no button. The matching button is then
                ' looked up in the ObjectHolder139 panel by the page title.
                If btnTab Is Nothing Then
                    btnTab = FindButton(ObjectHolder139.Invoke(Me), GetTabPageTitle(pagSelected))
                End If
                If btnTab IsNot Nothing Then
                    ' With a button, InstanceHolder123 receives the button's value joined to a
                    ' StringTable suffix. Without one, it receives a fixed StringTable text, while
                    ' _currentTab has already moved to the new page.
                    InstanceHolder564.Invoke(InstanceHolder123.Invoke(Me), SingletonHolder125.Execute(SingletonHolder002.Invoke(btnTab), StringTable.ReadString(19159)))
                    Return
                End If
                InstanceHolder564.Invoke(InstanceHolder123.Invoke(Me), StringTable.ReadString(19176))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Find a button by name in a button panel
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FindButton(ByVal tlpButtons As TableLayoutPanel, ByVal strName As String) As Button

        Dim btnRet As Button

        ' A missing panel and a control of another type with that name both yield Nothing, so
        ' callers need only one Nothing check.
        If tlpButtons Is Nothing Then
            btnRet = Nothing
        Else
            btnRet = TryCast(FindControlByName(tlpButtons, strName), Button)
        End If

        Return btnRet

    End Function

#End Region

End Class
End Namespace
