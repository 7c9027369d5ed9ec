' Holds the tag data for one shape: a name, a description, a generated identifier, and four tables
' of database, application, virtual and SST entries. The constructor creates the identifier and
' the four empty tables, each with a fixed set of columns. Edit_Attributes binds all of these to a
' modal form and copies the edited values back only when the dialog ends with OK.
Imports System.Data

Public Class ShapeTagData
    Private m_name As String
    Private m_description As String
    Private m_guid As String
    Private m_db As DataTable
    Private m_appl As DataTable
    Private m_virt As DataTable
    Private m_sst As DataTable

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_description
        End Get
        Set(value As String)
            m_description = value
        End Set
    End Property
    Public Property Guid() As String
        Get
            Return m_guid
        End Get
        Set(value As String)
            m_guid = value
        End Set
    End Property
    Public Property DB() As DataTable
        Get
            Return m_db
        End Get
        Set(value As DataTable)
            m_db = value
        End Set
    End Property
    Public Property Appl() As DataTable
        Get
            Return m_appl
        End Get
        Set(value As DataTable)
            m_appl = value
        End Set
    End Property
    Public Property Virt() As DataTable
        Get
            Return m_virt
        End Get
        Set(value As DataTable)
            m_virt = value
        End Set
    End Property
    Public Property SST() As DataTable
        Get
            Return m_sst
        End Get
        Set(value As DataTable)
            m_sst = value
        End Set
    End Property

    Sub New(ByVal name As String)
        ' A fresh GUID string is created for each instance, so two shapes with the same name still
        ' have different identifiers.
        Guid = System.Guid.NewGuid.ToString
        DB = New_DBTable()
        Appl = New_ApplTable()
        Virt = New_VirtTable()
        SST = New_SSTTable()
        Me.Name = name
    End Sub

    ''' <summary>
    ''' Columns are added by name only, so each one has the default String type.
    ''' </summary>
    Private Function New_DBTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Guid")
        tbl.Columns.Add("DBName")
        tbl.Columns.Add("Description")
        Return tbl
    End Function

    Private Function New_ApplTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Entry")
        tbl.Columns.Add("Applikation")
        tbl.Columns.Add("Description")
        Return tbl
    End Function
    ''' <summary>
    ''' The virtual table uses the same columns as the application table.
    ''' </summary>
    Private Function New_VirtTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Entry")
        tbl.Columns.Add("Applikation")
        tbl.Columns.Add("Description")
        Return tbl
    End Function
    ''' <summary>
    ''' This is the only table with a fourth column, SSTType.
    ''' </summary>
    Private Function New_SSTTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Entry")
        tbl.Columns.Add("SST")
        tbl.Columns.Add("Description")
        tbl.Columns.Add("SSTType")
        Return tbl
    End Function

    ''' <summary>
    ''' Returns the name after editing, or the name from before the dialog if it was not confirmed,
    ''' so the caller gets a usable label either way.
    ''' </summary>
    Function Edit_Attributes() As String
        Dim frm As New frmDescription
        frm.txtName.Text = Name
        frm.lblGuid.Text = Guid
        frm.txtDescription.Text = Description
        frm.c1appl.DataSource = Appl
        frm.c1appl.DataMember = Appl.TableName
        frm.c1db.DataSource = DB
        frm.c1db.DataMember = DB.TableName
        frm.c1virt.DataSource = Virt
        frm.c1virt.DataMember = Virt.TableName
        frm.C1SSt.DataSource = SST
        frm.C1SSt.DataMember = SST.TableName
        ' The name is saved before the dialog so it can be returned when the edits are discarded.
        Dim oldValue = Name
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            Name = frm.txtName.Text
            Description = frm.txtDescription.Text
            ' The tables currently bound to the form's controls replace the ones held by this
            ' object.
            DB = frm.c1db.DataSource
            Appl = frm.c1appl.DataSource
            Virt = frm.c1virt.DataSource
            SST = frm.C1SSt.DataSource
            frm.Dispose()
            Return Name
        Else
            frm.Dispose()
            Return oldValue
        End If

    End Function
End Class
