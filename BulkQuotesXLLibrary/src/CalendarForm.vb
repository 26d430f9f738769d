''' <summary>
''' Returns the picked day through CurrentDate as a short-date string in the current culture, the
''' same culture IsDate and CDate use to read it back.
''' </summary>
Public Class CalendarForm

#Region "Public properties"

    ' input getter/setter
    Public Property CurrentDate() As String
        Get
            Return m_CurrentDate
        End Get
        Set(ByVal value As String)
            m_CurrentDate = value
        End Set
    End Property

    ' input setter
    Public Property FormLocationValue() As Point
        Get
            Return m_Point
        End Get
        Set(ByVal value As Point)
            m_Point = value
        End Set
    End Property

    Public Sub New()
        ' COMPOSANT DE CONCEPTEUR WINDOWS FORM
        InitializeComponent()
        ' The runtime event is shared, so it keeps this form referenced until
        ' CalendarForm_Disposed removes the handler.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


#End Region

#Region "Private properties"

    Private m_CurrentDate As String, m_Point As Point

#End Region

#Region "Event handlers"

    'lorsque on click sur le bouton OK
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        AcceptSelectedDate()
    End Sub



    Private Sub AcceptSelectedDate()
        ' returns result by reading the property 
        Me.CurrentDate = MonthCalendarCurrent.SelectionEnd.Date.ToShortDateString
        ' If the window is closed any other way, CurrentDate keeps the value it was given.
        Me.Close()
    End Sub

    Private Sub CalendarForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Me.Location = m_Point
            ' If CurrentDate was never set, Trim throws after the location is applied and the
            ' empty Catch swallows it. A non-date string also leaves the calendar's own selection.
            If Len(m_CurrentDate.Trim) > 0 Then
                ' initialisation a la date actuelle
                If (IsDate(m_CurrentDate)) Then
                    ' formatage au format local Short Date
                    Dim dateS As Date = CDate(CurrentDate)
                    Me.MonthCalendarCurrent.SetDate(dateS)
                End If

            Else
                Me.MonthCalendarCurrent.SetDate(Date.Today)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' SetDate in CalendarForm_Shown does not raise DateSelected, so presetting the date does not
    ''' close the form.
    ''' </summary>
    Private Sub MonthCalendarCurrent_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendarCurrent.DateSelected
        'Event is raised only on single click or install of current date
        ' double click
        AcceptSelectedDate()
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        ' add your controls here
        ' default message box OK button
        Text = rh.getResStr(rInfo.GENERAL, "Calendar")
        ButtonOk.Text = rh.getResStr(rInfo.OK, "OK")
    End Sub


    Private Sub CalendarForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

End Class
