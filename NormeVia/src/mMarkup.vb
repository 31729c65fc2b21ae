' Builds XAML fragment strings for the directions view, to be concatenated and parsed elsewhere.
' DirectionsHeader opens a ScrollViewer and StackPanel, text and instruction blocks are appended,
' and DirectionsFooter closes them. The markup enums are passed by ordinal to xamlConstant, which
' turns them into XAML attribute names. All user text goes through CleanXaml because every
' attribute is written in single quotes. Most builders catch errors, log them with
' ErrorLog.WriteErrorLog and return an empty string, so one bad fragment does not break the
' surrounding markup.
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Module mMarkup


    Function DirectionsMarkup(ByVal sText As String)
        Return ""
    End Function
    ''' <summary>
    ''' Selects which lookup table xamlConstant uses for a given integer.
    ''' </summary>
    Public Enum XAMLConstType
        xamlTextAlign
        xamlVerticalAlign
        xamlFontWeight

    End Enum

    ''' <summary>
    ''' Emits one self-closing TextBlock. Margin is written in left, top, right, bottom order. The
    ''' foreground string is inserted unescaped, so it must already be a valid XAML brush value such
    ''' as a colour name.
    ''' </summary>
    Function MarkupText(ByVal sTextAlignment As MarkupTextAlign, ByVal sVerticalAlignment As MarkupVerticalAlign, ByVal lMarginL As Integer, lMarginT As Integer, lMarginR As Integer, lMarginB As Integer, ByVal sColumn As Integer, ByVal sColumnSpan As Integer, ByVal sRow As Integer, ByVal sFontWeight As MarkupFontWeight, ByVal sFontSize As Integer, ByVal sForeground As String, ByVal sText As String) As String
        Try
            Dim sVal As String = ""
            sVal += "<TextBlock TextWrapping='Wrap' TextAlignment='" & xamlConstant(XAMLConstType.xamlTextAlign, sTextAlignment)
            sVal += "' Margin='" & lMarginL & ", " & lMarginT & ", " & lMarginR & ", " & lMarginB
            sVal += " ' VerticalAlignment='" & xamlConstant(XAMLConstType.xamlVerticalAlign, sVerticalAlignment)
            sVal += "' FontWeight='" & xamlConstant(XAMLConstType.xamlFontWeight, sFontWeight) & "' FontSize='" & sFontSize
            sVal += "'  Foreground='" & sForeground.ToString
            sVal += "' Text='" & CleanXaml(sText) & "'/>"
            Return sVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MarkupText")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a two-column Grid: a narrow column for the step number and a wide column for the
    ''' text. With widths .15* and 1*, the number column gets about 13% of the width (.15 / 1.15).
    ''' The number block is always right-aligned, top-aligned and bold, whatever the arguments say.
    ''' Both blocks share the same margins, font size and foreground.
    ''' </summary>
    Function MarkupTextInstruction(ByVal sTextAlignment As MarkupTextAlign, ByVal sVerticalAlignment As MarkupVerticalAlign, ByVal lMarginL As Integer, lMarginT As Integer, lMarginR As Integer, lMarginB As Integer, ByVal sColumn As Integer, ByVal sColumnSpan As Integer, ByVal sRow As Integer, ByVal sFontWeight As MarkupFontWeight, ByVal sFontSize As Integer, ByVal sForeground As String, ByVal sText As String, ByVal InstructionNumber As String) As String
        Try
            Dim sVal As String = ""
            sVal += "<Grid>"
            sVal += "<Grid.ColumnDefinitions>"
            sVal += "<ColumnDefinition Width='.15*'/>"
            sVal += "<ColumnDefinition/>"
            sVal += "</Grid.ColumnDefinitions>"
            sVal += "<TextBlock Grid.Column='0' TextWrapping='Wrap' TextAlignment='Right' Margin='" & lMarginL & ", " & lMarginT & ", " & lMarginR & ", " & lMarginB
            sVal += " ' VerticalAlignment='Top' FontWeight='Bold' FontSize='" & sFontSize
            sVal += "'  Foreground='" & sForeground.ToString
            sVal += "' Text='" & InstructionNumber & "'/>"

            sVal += "<TextBlock Grid.Column='1' TextWrapping='Wrap' TextAlignment='" & xamlConstant(XAMLConstType.xamlTextAlign, sTextAlignment)
            sVal += "' Margin='" & lMarginL & ", " & lMarginT & ", " & lMarginR & ", " & lMarginB
            sVal += " ' VerticalAlignment='" & xamlConstant(XAMLConstType.xamlVerticalAlign, sVerticalAlignment)
            sVal += "' FontWeight='" & xamlConstant(XAMLConstType.xamlFontWeight, sFontWeight) & "' FontSize='" & sFontSize
            sVal += "'  Foreground='" & sForeground.ToString
            sVal += "' Text='" & CleanXaml(sText) & "'/>"

            sVal += "</Grid>"
            Return sVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MarkupTextInstruction")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Maps an enum ordinal to its XAML keyword. The Long parameter lets any of the markup enums be
    ''' passed directly. For example, muVaTop is 1, so the vertical-align table returns "Top". An
    ''' ordinal with no case, or an unknown table, returns an empty string, which leaves the
    ''' attribute blank.
    ''' </summary>
    Private Function xamlConstant(ByVal ConstType As XAMLConstType, ByVal iVal As Long) As String
        Try
            Select Case ConstType
                Case XAMLConstType.xamlTextAlign
                    Select Case iVal
                        Case 0
                            Return "Left"
                        Case 1
                            Return "Right"
                        Case 2
                            Return "Center"
                        Case 3
                            Return "Justify"
                    End Select
                Case XAMLConstType.xamlVerticalAlign
                    Select Case iVal
                        Case 0
                            Return "Center"
                        Case 1
                            Return "Top"
                        Case 2
                            Return "Bottom"
                        Case 3
                            Return "Stretch"
                    End Select
                Case XAMLConstType.xamlFontWeight
                    Select Case iVal
                        Case 0
                            Return "Normal"
                        Case 1
                            Return "Bold"
                    End Select
            End Select
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Bold tags are removed before escaping, so they never appear as literal text. On any
    ''' exception the error is logged and an empty string is returned.
    ''' </summary>
    Function CleanXaml(ByVal tStr As String) As String
        Try
            Dim Output As String
            ' Order matters here. Ampersands are escaped before < and > so the new entities are
            ' not escaped twice. The div replacements run last because they match the already
            ' escaped text: <div style="font-size:0.9em"> only exists as &lt;div
            ' style=&quot;font-size:0.9em&quot;&gt; by then. Apostrophes become backticks because
            ' every generated attribute is single-quoted.
            Output = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(tStr, "<b>", ""), "</b>", ""), "&&", "&amp;"), "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), """", "&quot;"), "'", "`"), "&lt;div style=&quot;font-size:0.9em&quot;&gt;", ". "), "&lt;/div&gt;", ".")
            Return Output
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CleanXaml")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The order of members in these three enums is load-bearing: xamlConstant matches on their
    ''' numeric values. Inserting or reordering a member changes which XAML keyword is produced.
    ''' </summary>
    Enum MarkupFontWeight
        muFwNormal
        muFwBold
    End Enum
    Enum MarkupTextAlign
        muTxtLeft
        muTxtRight
        muTxtCenter
        muTxtJustify
    End Enum
    Enum MarkupVerticalAlign
        muVaCenter
        muVaTop
        muVaBottom
        muVaStretch
    End Enum

    ''' <summary>
    ''' Builds a bordered panel with three rows: a title row, then four buttons for the compass
    ''' headings, then one full-width button. The last two rows are each .4 the height of the title
    ''' row. Every button routes its click to a handler named HyperClick and carries its target URL
    ''' in Tag. The host that loads this XAML must therefore provide that handler.
    ''' </summary>
    Function AddMarkupButtons(ByVal Lat As Double, ByVal Lng As Double) As String
        Dim sHtml As String = ""
        ' Base Street View image request for the given point. Each compass button appends its own
        ' heading parameter to it.
        Dim GSVUrl As String = "http://maps.googleapis.com/maps/api/streetview?size=640x640&location=" & Lat.ToString() & "," &
        Lng.ToString() & "&sensor=false"
        ' Only this browser link carries the "GSV_" prefix. That prefix is what sets its Tag apart
        ' from the four image requests.
        Dim HREF_URL As String = "GSV_http://maps.google.com/maps?q=" & Lat.ToString() & "," &
        Lng.ToString() & "&hl=en&ll=" & Lat.ToString() & "," & Lng.ToString() & "&spn=0.006679,0.013894&sll=" & Lat.ToString() & "," & Lng.ToString() & "&layer=c&cbp=13,199.17,,0,0.01&cbll=" & Lat.ToString() & "," & Lng.ToString() & "&t=m&z=17&vpsrc=0&iwloc=A"
        sHtml += "<Border BorderThickness='2' BorderBrush='DarkSlateGray' Padding='3' CornerRadius='5' Margin='5'>"
        sHtml += "<Grid>"
        sHtml += "<Grid.ColumnDefinitions>"
        sHtml += "<ColumnDefinition/>"
        sHtml += "<ColumnDefinition/>"
        sHtml += "<ColumnDefinition/>"
        sHtml += "<ColumnDefinition/>"
        sHtml += "</Grid.ColumnDefinitions>"

        sHtml += "<Grid.RowDefinitions>"
        sHtml += "<RowDefinition/>"
        sHtml += "<RowDefinition Height='.4*'/>"
        sHtml += "<RowDefinition Height='.4*'/>"
        sHtml += "</Grid.RowDefinitions>"

        sHtml += "<TextBlock Grid.ColumnSpan='4' Text='Google Street View' Foreground='DarkSlateGray' HorizontalAlignment='Center' Margin='0,0,0,5'/>"

        ' CleanXaml escapes the "&" separators in the query string as "&amp;". This lets the URL
        ' sit inside the single-quoted Tag attribute and still parse.
        sHtml += "<Button Background='DarkSlateGray' HorizontalAlignment='Stretch' VerticalAlignment='Stretch' Margin='2' Grid.Row='1' Grid.Column='0' Click='HyperClick' Tag='" & CleanXaml(GSVUrl & "&heading=0") & "'><TextBlock Foreground='White' FontSize='12' FontWeight='Bold' HorizontalAlignment='Center'>N 0º</TextBlock></Button>"
        sHtml += "<Button Background='DarkSlateGray' HorizontalAlignment='Stretch' VerticalAlignment='Stretch' Margin='2' Grid.Row='1' Grid.Column='1' Click='HyperClick' Tag='" & CleanXaml(GSVUrl & "&heading=90") & "'><TextBlock Foreground='White' FontSize='12' FontWeight='Bold' HorizontalAlignment='Center'>E 90º</TextBlock></Button>"
        sHtml += "<Button Background='DarkSlateGray' HorizontalAlignment='Stretch' VerticalAlignment='Stretch' Margin='2' Grid.Row='1' Grid.Column='2' Click='HyperClick' Tag='" & CleanXaml(GSVUrl & "&heading=180") & "'><TextBlock Foreground='White' FontSize='12' FontWeight='Bold' HorizontalAlignment='Center'>S 180º</TextBlock></Button>"
        sHtml += "<Button Background='DarkSlateGray' HorizontalAlignment='Stretch' VerticalAlignment='Stretch' Margin='2' Grid.Row='1' Grid.Column='3' Click='HyperClick' Tag='" & CleanXaml(GSVUrl & "&heading=270") & "'><TextBlock Foreground='White' FontSize='12' FontWeight='Bold' HorizontalAlignment='Center'>W 270º</TextBlock></Button>"

        sHtml += "<Button Background='Goldenrod' HorizontalAlignment='Stretch' VerticalAlignment='Stretch' Margin='2' Grid.Row='2' Grid.ColumnSpan='4' Click='HyperClick' Tag='" & CleanXaml(HREF_URL) & "'><TextBlock Foreground='White' FontSize='12' FontWeight='Bold' HorizontalAlignment='Center'>Open In Web Browser</TextBlock></Button>"

        sHtml += "</Grid>"
        sHtml += "</Border>"
        Return sHtml
    End Function

    ''' <summary>
    ''' A plain button whose Tag and caption are both escaped. Clicks go to the same HyperClick
    ''' handler as the Street View buttons.
    ''' </summary>
    Private Function XamlButton(ByVal Id As String, ByVal ButtonText As String, ByVal Tag As String, ByVal ImageId As String) As String
        Try
            Dim sVal As String = ""
            sVal += "<Button Click='HyperClick' Tag='" & CleanXaml(Tag) & "'>" & CleanXaml(ButtonText) & "</Button>"
            Return sVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "XamlButton")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Must be paired with DirectionsFooter around the generated blocks. The footer closes the
    ''' StackPanel and ScrollViewer in reverse order of opening.
    ''' </summary>
    Function DirectionsHeader(ByVal RowCount As Integer) As String
        Return "<ScrollViewer VerticalScrollBarVisibility='Auto'><StackPanel>"
    End Function
    Function DirectionsFooter() As String
        Return "</StackPanel></ScrollViewer>"
    End Function


End Module
