' Declares the read-and-write adapter contract for attachments, with Update, an unfiltered count,
' whole and paged fills, and a count, page and fill trio keyed on attachmentTypeID. A single
' attachment is loaded through FillByAttachmentID, which returns a Boolean, or through Fill with
' attachmentID, which returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxAttachmentDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xAttachmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    ''' <summary>
    ''' The attachmentTypeID trio takes the ID as a Long, the same key type the attachment-types
    ''' adapter uses.
    ''' </summary>
    Overloads Function GetRecordCountByAttachmentTypeID(ByVal attachmentTypeID As Long) As Integer
    Overloads Function FillPageByAttachmentTypeID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentTypeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByAttachmentTypeID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentTypeID As Long) As Integer
    Overloads Function FillByAttachmentID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xAttachmentDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xAttachmentDataSet, ByVal attachmentID As Long) As Integer

End Interface
