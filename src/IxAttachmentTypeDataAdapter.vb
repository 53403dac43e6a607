' Declares the read-and-write adapter contract for attachment types: Update, a count with no
' criteria, whole and paged fills, and two loads by a single attachmentTypeID.
' FillByAttachmentTypeID returns a Boolean, while the matching Fill overload returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxAttachmentTypeDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xAttachmentTypeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByAttachmentTypeID(ByVal dataSet As xAttachmentTypeDataSet, ByVal attachmentTypeID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet, ByVal attachmentTypeID As Long) As Integer

End Interface
