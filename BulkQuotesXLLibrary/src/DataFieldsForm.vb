' Lets the user pick which data columns to request from a quote source, and keeps the choice as a
' comma-separated list in DataFields. The caller sets DataFields, FormLocationValue and
' WebDataSourse before showing the form. On Shown, ManageFormSize moves the form, hides every
' checkbox, shows and stacks the boxes that the selected source offers, resizes the form, and then
' InitCheckBoxState ticks boxes from the incoming list. ButtonOK_Click rebuilds the list from the
' ticked boxes in a fixed order, writes it back to DataFields and closes the form, so the caller
' reads the result after closing. Caption and button text are translated again whenever the
' runtime raises LanguageChanged, and that handler is detached on Disposed.
Imports MlRuntime

Public Class DataFieldsForm
    ''' <summary>
    ''' Comma-separated field names such as "Date,Close". They are read case-insensitively when the
    ''' form loads and written back in the canonical spelling on OK.
    ''' </summary>
    Private m_DataFields As String
    ''' <summary>
    ''' Screen position applied once, on Shown, so setting it after the form appears has no effect.
    ''' </summary>
    Private m_FormLocationValue As Point
    ''' <summary>
    ''' Chooses which checkbox set ManageFormSize shows and which names ButtonOK_Click emits. A
    ''' value that no Case matches leaves every box hidden, and OK then sets DataFields to Nothing.
    ''' </summary>
    Private m_WebDataSourse As velranoEnums.TypeManagerRequest

    Public Sub New()
        InitializeComponent()
        ' The shared event holds a delegate that points back to this instance, so the Disposed
        ' handler removes it to stop a closed form from being kept reachable and updated.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    Public Property DataFields() As String
        Get
            Return Me.m_DataFields
        End Get
        Set(ByVal Value As String)
            Me.m_DataFields = value
        End Set
    End Property

    Public Property FormLocationValue() As Point
        Get
            Return Me.m_FormLocationValue
        End Get
        Set(ByVal Value As Point)
            Me.m_FormLocationValue = value
        End Set
    End Property

    Public Property WebDataSourse() As velranoEnums.TypeManagerRequest
        Get
            Return Me.m_WebDataSourse
        End Get
        Set(ByVal Value As velranoEnums.TypeManagerRequest)
            Me.m_WebDataSourse = value
        End Set
    End Property

    ''' <summary>
    ''' Layout runs on Shown rather than in the constructor, so the properties the caller sets after
    ''' construction are already in place.
    ''' </summary>
    Private Sub DataFieldsForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call Me.ManageFormSize()
    End Sub

    Private Sub ManageFormSize()
        ' If FormLocationValue was never set it is (0,0), which puts the form at the top-left
        ' corner of the screen.
        Me.Location = Me.m_FormLocationValue
        ' Every box is hidden first because the per-source cases and InitCheckBoxState rely on
        ' Visible to tell which boxes belong to the current source.
        Call Me.HideAll()

        ' Each case shows its boxes 20 pixels apart, starting at top 10, and sizes the form to
        ' fit. For example, the Yahoo history cases place seven boxes at 10 through 130 with a
        ' height of 234, while GoogleHist's six boxes end at 110 and use 210.
        Select Case Me.WebDataSourse
            Case velranoEnums.TypeManagerRequest.YahooHistAdjValues, velranoEnums.TypeManagerRequest.YahooHistNoAdjValues
                Me.SetCheckBoxVisibility(Me.CheckBoxDate, 10)
                Me.SetCheckBoxVisibility(Me.CheckBoxOpenPrice, 30)
                Me.SetCheckBoxVisibility(Me.CheckBoxHighPrice, 50)
                Me.SetCheckBoxVisibility(Me.CheckBoxLowPrice, 70)
                Me.SetCheckBoxVisibility(Me.CheckBoxClosePrice, 90)
                Me.SetCheckBoxVisibility(Me.CheckBoxVolume, 110)
                Me.SetCheckBoxVisibility(Me.CheckBoxAdjustedClose, 130)
                Me.Size = New System.Drawing.Size(190, 234)
            Case velranoEnums.TypeManagerRequest.YahooDividends
                Me.SetCheckBoxVisibility(Me.CheckBoxDate, 10)
                Me.SetCheckBoxVisibility(Me.CheckBoxDividends, 30)
                Me.Size = New System.Drawing.Size(190, 138)
            Case velranoEnums.TypeManagerRequest.Pifin
                Me.SetCheckBoxVisibility(Me.CheckBoxDate, 10)
                Me.SetCheckBoxVisibility(Me.CheckBoxOpenPrice, 30)
                Me.SetCheckBoxVisibility(Me.CheckBoxHighPrice, 50)
                Me.SetCheckBoxVisibility(Me.CheckBoxLowPrice, 70)
                Me.SetCheckBoxVisibility(Me.CheckBoxClosePrice, 90)
                Me.SetCheckBoxVisibility(Me.CheckBoxVolume, 110)
                Me.SetCheckBoxVisibility(Me.CheckBoxOpenInterest, 130)
                Me.Size = New System.Drawing.Size(190, 234)
            Case velranoEnums.TypeManagerRequest.GoogleHist
                Me.SetCheckBoxVisibility(Me.CheckBoxDate, 10)
                Me.SetCheckBoxVisibility(Me.CheckBoxOpenPrice, 30)
                Me.SetCheckBoxVisibility(Me.CheckBoxHighPrice, 50)
                Me.SetCheckBoxVisibility(Me.CheckBoxLowPrice, 70)
                Me.SetCheckBoxVisibility(Me.CheckBoxClosePrice, 90)
                Me.SetCheckBoxVisibility(Me.CheckBoxVolume, 110)
                Me.Size = New System.Drawing.Size(190, 210)
            Case velranoEnums.TypeManagerRequest.CBOEOptions

        End Select

        ' This must run after the visibility pass, because it only changes boxes that are visible.
        Call Me.InitCheckBoxState()
    End Sub

    ''' <summary>
    ''' Shows the box at a fixed left offset of 30 and at the given vertical position.
    ''' </summary>
    Private Sub SetCheckBoxVisibility(ByRef cbx As CheckBox, ByVal aTop As Integer)
        With cbx
            .Visible = True : .Location = New System.Drawing.Point(30, aTop)
        End With
    End Sub

    ''' <summary>
    ''' Sets the tick marks from DataFields. An empty or blank list ticks every visible box;
    ''' otherwise all visible boxes are cleared and only those named in the list are ticked.
    ''' </summary>
    Private Sub InitCheckBoxState()
        Dim DataField As String

        Try
            DataField = Nothing

            ' A blank list means all fields, so "  " ticks all seven Yahoo history boxes, and Exit
            ' Sub then skips the parsing below.
            If Len(Me.DataFields.Trim) = 0 Then
                With Me.CheckBoxDate
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxOpenPrice
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxHighPrice
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxLowPrice
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxClosePrice
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxVolume
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxOpenInterest
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxAdjustedClose
                    If .Visible Then .Checked = True
                End With
                With Me.CheckBoxDividends
                    If .Visible Then .Checked = True
                End With
                Exit Sub
            End If

            ' Clearing first makes sure any visible box not named in the list ends up unticked,
            ' whatever its previous state.
            With Me.CheckBoxDate
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxOpenPrice
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxHighPrice
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxLowPrice
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxClosePrice
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxVolume
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxOpenInterest
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxAdjustedClose
                If .Visible Then .Checked = False
            End With
            With Me.CheckBoxDividends
                If .Visible Then .Checked = False
            End With

            ' Tokens are trimmed and upper-cased, so " close,Date" ticks Close and Date. Unknown
            ' names, duplicates and empty tokens (such as one left by a trailing comma) change
            ' nothing. Names for boxes hidden under the current source, such as "DIVIDEND" for
            ' GoogleHist, also do nothing.
            For Each DataField In Split(Me.DataFields, ",")
                Select Case DataField.ToUpper.Trim
                    Case "DATE"
                        With Me.CheckBoxDate
                            If .Visible Then .Checked = True
                        End With
                    Case "OPEN"
                        With Me.CheckBoxOpenPrice
                            If .Visible Then .Checked = True
                        End With
                    Case "HIGH"
                        With Me.CheckBoxHighPrice
                            If .Visible Then .Checked = True
                        End With
                    Case "LOW"
                        With Me.CheckBoxLowPrice
                            If .Visible Then .Checked = True
                        End With
                    Case "CLOSE"
                        With Me.CheckBoxClosePrice
                            If .Visible Then .Checked = True
                        End With
                    Case "VOLUME"
                        With Me.CheckBoxVolume
                            If .Visible Then .Checked = True
                        End With
                    Case "OPENINT"
                        With Me.CheckBoxOpenInterest
                            If .Visible Then .Checked = True
                        End With
                    Case "ADJCLOSE"
                        With Me.CheckBoxAdjustedClose
                            If .Visible Then .Checked = True
                        End With
                    Case "DIVIDEND"
                        With Me.CheckBoxDividends
                            If .Visible Then .Checked = True
                        End With
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets every box to hidden so that boxes from a source chosen on an earlier showing do not
    ''' stay visible.
    ''' </summary>
    Private Sub HideAll()
        Me.CheckBoxDate.Visible = False
        Me.CheckBoxOpenPrice.Visible = False
        Me.CheckBoxHighPrice.Visible = False
        Me.CheckBoxLowPrice.Visible = False
        Me.CheckBoxClosePrice.Visible = False
        Me.CheckBoxVolume.Visible = False
        Me.CheckBoxOpenInterest.Visible = False
        Me.CheckBoxAdjustedClose.Visible = False
        Me.CheckBoxDividends.Visible = False
    End Sub

    ''' <summary>
    ''' Builds the result in a fixed column order per source, whatever order the user ticked boxes
    ''' in or the input listed them. For GoogleHist, ticking Close and then Date gives "Date,Close".
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim length As Integer
        Dim DataField As String

        ' Starts as Nothing; concatenation treats Nothing as an empty string, so the first name is
        ' appended cleanly.
        DataField = Nothing

        Select Case Me.WebDataSourse
            Case velranoEnums.TypeManagerRequest.YahooHistAdjValues, velranoEnums.TypeManagerRequest.YahooHistNoAdjValues
                With Me.CheckBoxDate
                    If .Checked Then DataField = DataField & "Date" & ","
                End With
                With Me.CheckBoxOpenPrice
                    If .Checked Then DataField = DataField & "Open" & ","
                End With
                With Me.CheckBoxHighPrice
                    If .Checked Then DataField = DataField & "High" & ","
                End With
                With Me.CheckBoxLowPrice
                    If .Checked Then DataField = DataField & "Low" & ","
                End With
                With Me.CheckBoxClosePrice
                    If .Checked Then DataField = DataField & "Close" & ","
                End With
                With Me.CheckBoxVolume
                    If .Checked Then DataField = DataField & "Volume" & ","
                End With
                With Me.CheckBoxAdjustedClose
                    If .Checked Then DataField = DataField & "AdjClose" & ","
                End With
            Case velranoEnums.TypeManagerRequest.YahooDividends
                With Me.CheckBoxDate
                    If .Checked Then DataField = DataField & "Date" & ","
                End With
                With Me.CheckBoxDividends
                    If .Checked Then DataField = DataField & "Dividend" & ","
                End With
            Case velranoEnums.TypeManagerRequest.Pifin
                With Me.CheckBoxDate
                    If .Checked Then DataField = DataField & "Date" & ","
                End With
                With Me.CheckBoxOpenPrice
                    If .Checked Then DataField = DataField & "Open" & ","
                End With
                With Me.CheckBoxHighPrice
                    If .Checked Then DataField = DataField & "High" & ","
                End With
                With Me.CheckBoxLowPrice
                    If .Checked Then DataField = DataField & "Low" & ","
                End With
                With Me.CheckBoxClosePrice
                    If .Checked Then DataField = DataField & "Close" & ","
                End With
                With Me.CheckBoxVolume
                    If .Checked Then DataField = DataField & "Volume" & ","
                End With
                With Me.CheckBoxOpenInterest
                    If .Checked Then DataField = DataField & "OpenInt" & ","
                End With
            Case velranoEnums.TypeManagerRequest.GoogleHist
                With Me.CheckBoxDate
                    If .Checked Then DataField = DataField & "Date" & ","
                End With
                With Me.CheckBoxOpenPrice
                    If .Checked Then DataField = DataField & "Open" & ","
                End With
                With Me.CheckBoxHighPrice
                    If .Checked Then DataField = DataField & "High" & ","
                End With
                With Me.CheckBoxLowPrice
                    If .Checked Then DataField = DataField & "Low" & ","
                End With
                With Me.CheckBoxClosePrice
                    If .Checked Then DataField = DataField & "Close" & ","
                End With
                With Me.CheckBoxVolume
                    If .Checked Then DataField = DataField & "Volume" & ","
                End With
            Case velranoEnums.TypeManagerRequest.CBOEOptions

        End Select

        ' Each chosen name adds a trailing comma, so the last character is dropped and
        ' "Date,Open," becomes "Date,Open". With nothing ticked the length is 0, and DataFields is
        ' set to Nothing rather than an empty string.
        length = Len(DataField)
        If length > 0 Then
            DataField = Mid(DataField, 1, length - 1)
        End If
        ' Only this handler writes DataFields, so closing the form any other way leaves it as the
        ' caller passed it in.
        Me.DataFields = DataField
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on each LanguageChanged event and fetches the caption and OK button text from
    ''' MlTranslator again. The constructor does not call it, so those texts stay as designed until
    ''' the first language change.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'This form has caption & controls so translate these
        Me.Text = MlTranslator.TranslateMessage(9, "")
        ButtonOK.Text = MlTranslator.TranslateMessage(rInfo.OK, "")
    End Sub

    Private Sub DataFieldsForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Uses the same AddressOf target as the constructor so that the matching delegate is
        ' removed from the shared event.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub


End Class
