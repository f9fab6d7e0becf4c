' Keeps a report page's orientation, paper kind and four margins, and works out from them the
' width left for content. Each setter stores a value and raises PageSettingChanged only when it
' differs from the stored one. The constructor fills in Letter portrait with 0.5 margins through
' SetDefaults and raises no event. AvailablePageWidth calls GetAvailableWidth on every read, so it
' reflects the current fields. Clone copies every field through MemberwiseClone, including the
' event's delegate field, so the copy notifies the same handlers as the original.
Option Explicit On
Imports MivoNor.mEnumerations

Imports System.Drawing.Printing

''' -----------------------------------------------------------------------------
''' Project	 : BRASATECReports
''' Class	 : clsPageSetting
''' 
''' -----------------------------------------------------------------------------
'''
Public Class cPageSetting
    Implements ICloneable
#Region " Publicly Exposed Variables and Properties "
    Public Event PageSettingChanged()

    Private muOrientation As EnumPageOrientation
    Public Property Orientation() As EnumPageOrientation
        Get
            Orientation = muOrientation
        End Get
        Set(ByVal Value As EnumPageOrientation)
            If Value <> muOrientation Then
                muOrientation = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property
    Private mnLeftMargin As Single
    Public Property LeftMargin() As Single
        Get
            LeftMargin = mnLeftMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnLeftMargin Then
                mnLeftMargin = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property
    Private mnRightMargin As Single
    Public Property RightMargin() As Single
        Get
            RightMargin = mnRightMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnRightMargin Then
                mnRightMargin = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property

    Private mnTopMargin As Single
    Public Property TopMargin() As Single
        Get
            TopMargin = mnTopMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnTopMargin Then
                mnTopMargin = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property
    Private mnBottomMargin As Single
    Public Property BottomMargin() As Single
        Get
            BottomMargin = mnBottomMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnBottomMargin Then
                mnBottomMargin = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property
    Private muPageType As PaperKind
    Public Property PageType() As PaperKind
        Get
            PageType = muPageType
        End Get
        Set(ByVal Value As PaperKind)
            If Value <> muPageType Then
                muPageType = Value
                RaiseEvent PageSettingChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No value is cached, so a change to a margin, the orientation or the paper kind shows up on
    ''' the next read.
    ''' </summary>
    ReadOnly Property AvailablePageWidth() As Single
        Get
            AvailablePageWidth = GetAvailableWidth()
        End Get
    End Property

#End Region

#Region " Private Methods "

    Private Sub SetDefaults()
        muOrientation = EnumPageOrientation.Potrait
        mnLeftMargin = 0.5
        mnRightMargin = 0.5
        mnTopMargin = 0.5
        mnBottomMargin = 0.5
        muPageType = PaperKind.Letter
    End Sub


    ''' <summary>
    ''' Starts from 8.5 in portrait or 11 in landscape, the same for A4 and Letter. Any other
    ''' PaperKind matches no Case, so the start stays 0 and the result is just the negated sum of
    ''' the margins.
    ''' </summary>
    Private Function GetAvailableWidth() As Single

        Select Case muPageType

            Case PaperKind.A4
                If muOrientation = EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 8.5
                Else
                    GetAvailableWidth = 11
                End If

            Case PaperKind.Letter
                If muOrientation = EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 8.5
                Else
                    GetAvailableWidth = 11
                End If
        End Select

        ' Portrait subtracts the left and right margins, landscape the top and bottom ones. With
        ' the defaults, Letter portrait gives 8.5 - (0.5 + 0.5) = 7.5 and landscape gives 11 -
        ' (0.5 + 0.5) = 10.
        If muOrientation = EnumPageOrientation.Potrait Then
            GetAvailableWidth = GetAvailableWidth - (mnLeftMargin + mnRightMargin)
        Else
            GetAvailableWidth = GetAvailableWidth - (mnBottomMargin + mnTopMargin)
        End If

    End Function

#End Region

#Region "Class Level Variables"
#End Region

#Region " Constructor "
    Public Sub New()
        SetDefaults()
    End Sub

#End Region

#Region " Public Methods "

#End Region

    ''' <summary>
    ''' The copy shares the original's PageSettingChanged subscribers, so a change on either object
    ''' reaches the same handlers.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
