Imports System.IO

''' <summary>
''' The result of Profile_Old.LoadProfile.
''' </summary>
Public Enum LoadProfileResult
    LoadSuccessful
    ProfileNotFound
    UnableToLoad
End Enum

''' <summary>
''' The profile being worked on: its file, its source and destination, the protected words and
''' tags and the file settings. Two profiles with the same values are equal, which is how unsaved
''' changes are found.
''' </summary>
Public Class Profile_Old
    Public Property Name As String
    Public Property SourcePath As String
    Public Property DestinationPath As String
    Public Property WordList As List(Of Token)
    Public Property TagList As List(Of Token)
    Public Property ProfileFileSettings As FileSettings

    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Empties the profile: no file, no paths, no words or tags, the default file settings.
    ''' </summary>
    Public Sub Clear()
        Me.Name = ""
        Me.SourcePath = ""
        Me.DestinationPath = ""
        Me.WordList = New List(Of Token)
        Me.TagList = New List(Of Token)
        Me._ProfileFileSettings.Initialize()
    End Sub

    Public Sub ResetFilters(ByVal enable As Boolean)
        Me._ProfileFileSettings.ResetFilters(enable)
    End Sub

    ''' <summary>
    ''' A copy whose lists are separate from this profile's.
    ''' </summary>
    Public Function Clone() As Profile_Old
        Dim copy As Profile_Old = DirectCast(Me.MemberwiseClone(), Profile_Old)
        copy.WordList = New List(Of Token)(Me.WordList)
        copy.TagList = New List(Of Token)(Me.TagList)
        Return copy
    End Function

    ''' <summary>
    ''' Reads the profile file written by Profile.WriteToXML into this profile. The profile is
    ''' changed only when the file could be read.
    ''' </summary>
    Public Function LoadProfile(ByVal path As String) As LoadProfileResult
        If Not File.Exists(path) Then Return LoadProfileResult.ProfileNotFound
        Dim loaded As Profile = Profile.ReadFromXml(path)
        If IsNothing(loaded.Name) Then Return LoadProfileResult.UnableToLoad

        Me.Clear()
        Me.Name = path
        If loaded.WordList IsNot Nothing Then Me.WordList = loaded.WordList
        If loaded.TagList IsNot Nothing Then Me.TagList = loaded.TagList
        Me.ProfileFileSettings = loaded.ProfileFileSettings
        Me.DestinationPath = loaded.DestinationFolderPath
        If loaded.ProfileFileInfoList IsNot Nothing AndAlso loaded.ProfileFileInfoList.Count > 0 Then
            Me.SourcePath = loaded.ProfileFileInfoList(0).SourcePath
        End If
        Return LoadProfileResult.LoadSuccessful
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As Profile_Old = TryCast(obj, Profile_Old)
        If other Is Nothing Then Return False
        Return String.Equals(Me.Name, other.Name) AndAlso String.Equals(Me.SourcePath, other.SourcePath) _
            AndAlso String.Equals(Me.DestinationPath, other.DestinationPath) _
            AndAlso Me.ProfileFileSettings.Equals(other.ProfileFileSettings) _
            AndAlso Me.WordList.SequenceEqual(other.WordList) AndAlso Me.TagList.SequenceEqual(other.TagList)
    End Function
End Class
