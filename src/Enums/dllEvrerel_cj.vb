' Declares the numeric codes the rest of the program passes around for item-opening options,
' access levels, file types, library purposes, and client and server operation requests. A member
' with no explicit value takes the previous value plus one, so codes fall into numbered groups
' (11, 21, 31…) and adding a member inside a group renumbers the members after it. InsideVersion
' is what modShoftRegi maps two-letter code prefixes to.
Imports System.Windows.Forms


#Region "枚举"
Namespace Enums
    ''' <summary>
    ''' Values run 0 to 7, so each combined member equals the sum of its parts, e.g. 备注子项目 = 3 = 备注
    ''' (1) + 子项目 (2); the enum carries no Flags attribute.
    ''' </summary>
    Public Enum OpenItems
        None
        备注
        子项目
        备注子项目
        附件
        备注附件
        子项目附件
        备注子项目附件
    End Enum

    Public Enum Fjgl
        可以
        不能
    End Enum

#Region "软件版本="
    ''' <summary>
    ''' 0 is not a member, and z_GetSbmPre_i returns it for an unknown prefix. z_CharChan_b reduces
    ''' values above 10 to their last digit, so 共享权限设置 (101) shifts digits by 1, the same as
    ''' 通用信息管理系统.
    ''' </summary>
    Public Enum InsideVersion
        通用信息管理系统 = 1
        学生成绩管理系统 = 2
        题库管理 = 3
        学生档案管理 = 4
        学校信息管理系统 = 5
        Web服务 = 9
        共享权限设置 = 101
    End Enum
#End Region


    Public Enum XxkIsFull
        NullValue = -2
        HasRegisted = -1
        NoFull = 0
        NearFull = 1
        IsFull = 2
        OverFull = 3
    End Enum

    Public Enum XmAccessQx
        无
        只读
        新建
        修改自建
        修改
        完全
    End Enum

    ''' <summary>
    ''' The first three members are 0 to 2; 只读 restarts at 11, and the members after it become 12,
    ''' 13 and 14.
    ''' </summary>
    Public Enum XxkAccessQx
        无
        完全
        自定义
        只读 = 11
        新建
        修改自建
        修改
    End Enum

    Public Enum Wjnr
        可以访问
        禁止访问附件
        禁止访问全部内容
    End Enum

    Public Enum Wjdj
        无
        初级
        中级
        高级
        最高级
    End Enum
    Public Enum XXfw
        全部
        自定义
    End Enum

    Public Enum SjkTYpe
        mdf '  '数据库
        sdf ' '数据库备份
    End Enum

    Public Enum FileType
        None
        Text
        Html
        Word = 11
        Excel
        Powerpoint
        Wps = 31
        Et
        Zip = 41
        Rar
        Picture = 51
    End Enum
    ''' <summary>
    ''' 息息库校用途值
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum XxkPurpose
        NoValue = -1
        基本 = 0
        公共交流库 = 2
        学生基本信息库 = 10
        学生详情信息库 = 101
        考试信息设置库 = 11
        考试成绩库 = 12
        题库 = 20
    End Enum

    Public Enum DatumOperDetail
        None
        GetXmQx
        ExecuteNonQuery
        ExecuteScalar
        GetXxkQx
        Exec_IgnorErr
        GetGroupId ' 由文件返回静态Groupid
        OpenLjwj = 11
        ChangeXxkMm
        AddNewXm ' 初始化新建立项目文件
        CopyFltoAllXm  ' 复制文件到所有项目下

        DeleteFile = 21 ' 删除文件(Ljwj)
        DeleteFolder   ' 删除文件夹
        CopyFile   ' 复制文件(复制时亦生成快捷方式文件)
        CopyFolder  ' 复制文件夹
        MoveFile
        MoveFolder
        RenameFile
        RenameFolder
        CreateFile ' 创建文件
        CreateDir = 31

        GetDirFiles = 41
        GetDirFileTimes
        XxkIsFull = 51
        CreaModSjk  '  生成模本数据库
        CompressFj
        CompressDir
        GetSoftZchm
        ExecNonQuery_NoBack = 101
        Exec_IgnorErr_NoBack
    End Enum


#Region "IdType="
    Public Enum Yhcan
        不能
        可以
    End Enum


#End Region

#Region "服务端处理"
    Public Enum ServOper
        SynchroBack
        AcceKeepDays
        ModiKeepDays
        SaveRegFile = 6
        RestoreXxk = 11
        DeleteTmpFile = 21
        DeleteFolder
    End Enum

    Public Enum ServerPara
        ServerTime = 1
        IsRegist
        AcceKeepDays
        ModiKeepDays
        SyncBack_jh
        ServerId
        NoTables = 11
        Xxk1RelaPath = 101
        GetFileSize = 201
        IsFileExist
        SoftUpdate = 211
        TkLoginUserCheck = 221
        TkRegiUserCheck
        TkLoginInfo
        TkRegist
    End Enum
#End Region

End Namespace
#End Region
