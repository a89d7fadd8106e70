' Stand-in for Infragistics.Win (Infragistics NetAdvantage for Windows Forms, shared part): the Appearance
' settings, the value lists and the enums that the designer files of src/ set. Most settings are accepted
' and kept only; BackColor and Image are the ones the grid and the explorer bar draw.
Imports System.Drawing

Namespace Infragistics.Win

#Region " Enums "

    ''' <summary>A yes/no setting that can also be left at the control's default.</summary>
    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    ''' <summary>Border style of grid elements (accepted, not drawn).</summary>
    Public Enum UIElementBorderStyle
        Solid
        Dotted
    End Enum

    ''' <summary>Gradient direction of an appearance (accepted, not drawn).</summary>
    Public Enum GradientStyle
        Vertical
        Horizontal
    End Enum

    ''' <summary>Gradient area of an appearance (accepted, not drawn).</summary>
    Public Enum GradientAlignment
        Element
    End Enum

    ''' <summary>How long text is cut (accepted, not drawn).</summary>
    Public Enum TextTrimming
        EllipsisCharacter
    End Enum

    ''' <summary>Look of the column headers (accepted, not drawn).</summary>
    Public Enum HeaderStyle
        WindowsXPCommand
    End Enum

#End Region

#Region " Appearance "

    ''' <summary>
    ''' Colours and image of a screen element. The element that owns the appearance is told when
    ''' BackColor changes, so a colour set after binding still shows.
    ''' </summary>
    Public Class Appearance

        Private m_clrBackColor As Color = Color.Empty
        Friend m_objOnChange As Action(Of Appearance)

        ''' <summary>Background colour.</summary>
        Public Property BackColor() As Color
            Get
                Return m_clrBackColor
            End Get
            Set(ByVal value As Color)
                m_clrBackColor = value
                If m_objOnChange IsNot Nothing Then m_objOnChange(Me)
            End Set
        End Property

        ''' <summary>Second gradient colour (accepted, not drawn).</summary>
        Public Property BackColor2() As Color
        ''' <summary>Gradient area (accepted, not drawn).</summary>
        Public Property BackGradientAlignment() As GradientAlignment
        ''' <summary>Gradient direction (accepted, not drawn).</summary>
        Public Property BackGradientStyle() As GradientStyle
        ''' <summary>Border colour (accepted, not drawn).</summary>
        Public Property BorderColor() As Color
        ''' <summary>Text colour (accepted, not drawn).</summary>
        Public Property ForeColor() As Color
        ''' <summary>Image of the element (the explorer bar shows it on its items).</summary>
        Public Property Image() As Image
        ''' <summary>Horizontal text alignment as text, e.g. "Left" (accepted, not drawn).</summary>
        Public Property TextHAlignAsString() As String
        ''' <summary>How long text is cut (accepted, not drawn).</summary>
        Public Property TextTrimming() As TextTrimming

    End Class

#End Region

#Region " ValueList "

    ''' <summary>Maps cell values to the text shown for them (e.g. True to "Yes").</summary>
    Public Class ValueList

        Private m_colItems As New ValueListItemsCollection

        ''' <summary>The value/text pairs of the list.</summary>
        Public ReadOnly Property ValueListItems() As ValueListItemsCollection
            Get
                Return m_colItems
            End Get
        End Property

        ''' <summary>Text shown for objValue: the text of the first item whose value equals it, else the value itself.</summary>
        Friend Function GetText(ByVal objValue As Object) As String
            For Each objItem As KeyValuePair(Of Object, String) In m_colItems.m_lstItems
                If Object.Equals(objItem.Key, objValue) Then Return objItem.Value
            Next
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            Return objValue.ToString
        End Function

    End Class

    ''' <summary>The items of a ValueList.</summary>
    Public Class ValueListItemsCollection

        Friend m_lstItems As New List(Of KeyValuePair(Of Object, String))

        ''' <summary>Adds an item that shows strDisplayText for objDataValue.</summary>
        Public Sub Add(ByVal objDataValue As Object, ByVal strDisplayText As String)
            m_lstItems.Add(New KeyValuePair(Of Object, String)(objDataValue, strDisplayText))
        End Sub

    End Class

#End Region

End Namespace
