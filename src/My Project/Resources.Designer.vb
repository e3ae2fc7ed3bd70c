'------------------------------------------------------------------------------
' My.Resources: Resources.resx の厳密に型指定されたリソースへのアクセス
'------------------------------------------------------------------------------
Namespace My.Resources

    ''' <summary>
    ''' リソースの参照用モジュール
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DatabaseDefine.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CodeInfo() As String
            Get
                Return ResourceManager.GetString("CodeInfo")
            End Get
        End Property

        Friend ReadOnly Property DatabaseDefine() As String
            Get
                Return ResourceManager.GetString("DatabaseDefine")
            End Get
        End Property

        Friend ReadOnly Property ForeignKeyInfo() As String
            Get
                Return ResourceManager.GetString("ForeignKeyInfo")
            End Get
        End Property

        Friend ReadOnly Property IndexInfo() As String
            Get
                Return ResourceManager.GetString("IndexInfo")
            End Get
        End Property

        Friend ReadOnly Property SrcInfo() As String
            Get
                Return ResourceManager.GetString("SrcInfo")
            End Get
        End Property

        Friend ReadOnly Property TableInfo() As String
            Get
                Return ResourceManager.GetString("TableInfo")
            End Get
        End Property

        Friend ReadOnly Property TriggerInfo() As String
            Get
                Return ResourceManager.GetString("TriggerInfo")
            End Get
        End Property

        Friend ReadOnly Property TriggerInfo_sub() As String
            Get
                Return ResourceManager.GetString("TriggerInfo_sub")
            End Get
        End Property

        Friend ReadOnly Property ViewInfo() As String
            Get
                Return ResourceManager.GetString("ViewInfo")
            End Get
        End Property

        Friend ReadOnly Property arrow1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrows() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrows"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property checked() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("checked"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property common() As String
            Get
                Return ResourceManager.GetString("common")
            End Get
        End Property

        Friend ReadOnly Property define() As String
            Get
                Return ResourceManager.GetString("define")
            End Get
        End Property

        Friend ReadOnly Property dummy() As String
            Get
                Return ResourceManager.GetString("dummy")
            End Get
        End Property

        Friend ReadOnly Property favicon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("favicon"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property htmlcolorset() As String
            Get
                Return ResourceManager.GetString("htmlcolorset")
            End Get
        End Property

        Friend ReadOnly Property index() As String
            Get
                Return ResourceManager.GetString("index")
            End Get
        End Property

        Friend ReadOnly Property index_sp() As String
            Get
                Return ResourceManager.GetString("index_sp")
            End Get
        End Property

        Friend ReadOnly Property jquery_min() As String
            Get
                Return ResourceManager.GetString("jquery_min")
            End Get
        End Property

        Friend ReadOnly Property notchecked() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("notchecked"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property perfect_scrollbar() As String
            Get
                Return ResourceManager.GetString("perfect_scrollbar")
            End Get
        End Property

        Friend ReadOnly Property perfect_scrollbar_min() As String
            Get
                Return ResourceManager.GetString("perfect_scrollbar_min")
            End Get
        End Property

        Friend ReadOnly Property realtimesearch() As String
            Get
                Return ResourceManager.GetString("realtimesearch")
            End Get
        End Property

        Friend ReadOnly Property sql_reserved_lower() As String
            Get
                Return ResourceManager.GetString("sql_reserved_lower")
            End Get
        End Property

        Friend ReadOnly Property sql_reserved_upper() As String
            Get
                Return ResourceManager.GetString("sql_reserved_upper")
            End Get
        End Property

        Friend ReadOnly Property sql_reserved_words() As String
            Get
                Return ResourceManager.GetString("sql_reserved_words")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement() As String
            Get
                Return ResourceManager.GetString("sqlstatement")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement_parts_1() As String
            Get
                Return ResourceManager.GetString("sqlstatement_parts_1")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement_parts_2() As String
            Get
                Return ResourceManager.GetString("sqlstatement_parts_2")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement_parts_3() As String
            Get
                Return ResourceManager.GetString("sqlstatement_parts_3")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement_parts_5() As String
            Get
                Return ResourceManager.GetString("sqlstatement_parts_5")
            End Get
        End Property

        Friend ReadOnly Property sqlstatement_parts_6() As String
            Get
                Return ResourceManager.GetString("sqlstatement_parts_6")
            End Get
        End Property

        Friend ReadOnly Property DatabaseDefineTemplete_a4h_01() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DatabaseDefineTemplete_a4h_01"), Byte())
            End Get
        End Property

        Friend ReadOnly Property DatabaseDefineTemplete_a4v_01() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DatabaseDefineTemplete_a4v_01"), Byte())
            End Get
        End Property

        Friend ReadOnly Property DatabaseDefineSubInfo() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DatabaseDefineSubInfo"), Byte())
            End Get
        End Property

    End Module
End Namespace
