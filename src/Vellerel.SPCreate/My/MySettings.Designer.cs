#pragma warning disable 1591

namespace Vellerel.SPCreate.My {
    
    
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator"+
        "", "9.0.0.0")]
    internal sealed class MySettings : global::System.Configuration.ApplicationSettingsBase {
        
        private static bool addedHandler;
        
        private static object addedHandlerLockObject = new object();
        
        private static MySettings defaultInstance = ((MySettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public MySettings() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private static void AutoSaveSettings(global::System.Object sender, global::System.EventArgs e) {
            if (global::Vellerel.SPCreate.My.MyProject.Application.SaveMySettingsOnExit) {
                global::Vellerel.SPCreate.My.MySettings.Default.Save();
            }
        }
        
        public static MySettings Default {
            get {
                if ((addedHandler == false)) {
                    lock (addedHandlerLockObject) {
                        if ((addedHandler == false)) {
                            global::Vellerel.SPCreate.My.MyProject.Application.Shutdown += new global::Microsoft.VisualBasic.ApplicationServices.ShutdownEventHandler(MySettings.AutoSaveSettings);
                            addedHandler = true;
                        }
                    }
                }
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int LicenseCount {
            get {
                return ((int)(this["LicenseCount"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("YOUR_LICENSE_KEY")]
        public string LicenseKey {
            get {
                return ((string)(this["LicenseKey"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("2008")]
        public string SQLServerVersion {
            get {
                return ((string)(this["SQLServerVersion"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("dbserver.example\\SQL2008")]
        public string ServerName {
            get {
                return ((string)(this["ServerName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SPC")]
        public string DatabaseName {
            get {
                return ((string)(this["DatabaseName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string UserID {
            get {
                return ((string)(this["UserID"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Password {
            get {
                return ((string)(this["Password"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool IsAlias {
            get {
                return ((bool)(this["IsAlias"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool IsPrefix {
            get {
                return ((bool)(this["IsPrefix"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("dbo.up_xxxxx")]
        public string StoredProcedureName {
            get {
                return ((string)(this["StoredProcedureName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public byte Certification {
            get {
                return ((byte)(this["Certification"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("60")]
        public int CommandTimeout {
            get {
                return ((int)(this["CommandTimeout"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool IsDropProc {
            get {
                return ((bool)(this["IsDropProc"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool IsAlterProc {
            get {
                return ((bool)(this["IsAlterProc"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"IF EXISTS (SELECT * FROM sys.objects
           WHERE object_id = OBJECT_ID(N'{REPLACE_StoredProcedureName}')
           AND type = N'P')
    DROP PROCEDURE {REPLACE_StoredProcedureName}
GO")]
        public string DropProc2005 {
            get {
                return ((string)(this["DropProc2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("IF EXISTS (select * from sysobjects\r\n           where id = object_id(N\'{REPLACE_StoredProced" +
            "ureName}\')\r\n\t\t   and OBJECTPROPERTY(id, N\'IsProcedure\') = 1)\r\n    DROP PROCEDURE {REPL" +
            "ACE_StoredProcedureName}\r\nGO")]
        public string DropProc2000 {
            get {
                return ((string)(this["DropProc2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("S")]
        public string SQLKind {
            get {
                return ((string)(this["SQLKind"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool IsType {
            get {
                return ((bool)(this["IsType"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"char=chr
varchar=vchr
nchar=nchr
nvarchar=nvchr
text=txt
ntext=ntxt
datetime=dtm
smalldatetime=sdtm
tinyint=tint
smallint=sint
int=int
bigint=bint
numeric=dec
decimal=dec
real=ral
float=flt
smallmoney=smny
money=mny
binary=bin
varbinary=vbin
image=img
bit=bit
timestamp=tsp
uniqueidentifier=guid
xml=xml
sql_variant=var
date=dat
time=tim
datetime2=dt2
datetimeoffset=dto")]
        public string Prefix {
            get {
                return ((string)(this["Prefix"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelectOutput2005 {
            get {
                return ((string)(this["TemplateSelectOutput2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateInsert2005 {
            get {
                return ((string)(this["TemplateInsert2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateUpdate2005 {
            get {
                return ((string)(this["TemplateUpdate2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateDelete2005 {
            get {
                return ((string)(this["TemplateDelete2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelect2005 {
            get {
                return ((string)(this["TemplateSelect2005"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\t/* ローカル変数の宣言 */\r\n\tDECLARE  @err\t\tint\t\t--@@ERRORの保持\r\n\t        ,@row\t\tint\t\t--@@ROWCOUNTの保持\r\n\r\n{REPLACE_SQL}\r\n\r\n\tselect @err = @@ERROR,@row = @@ROWCOUNT\r\n\r\n\t/* エラーチェック */\r\n\tIF @err != 0\r\n\tBEGIN\r\n\t\t--エラー時の処理\r\n\tEND\r\n\tELSE\r\n\tBEGIN\r\n\t\tIF @row = 0\r\n\t\tBEGIN\r\n\t\t\t--該当データなし時の処理\r\n\t\tEND\r\n\t\tELSE\r\n\t\tBEGIN\r\n\t\t\t--エラーなし時の処理\r\n\t\t\tRETURN 0\r\n\t\tEND\r\n\tEND\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelect2000 {
            get {
                return ((string)(this["TemplateSelect2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\t/* ローカル変数の宣言 */\r\n\tDECLARE  @err\t\tint\t\t--@@ERRORの保持\r\n\t        ,@row\t\tint\t\t--@@ROWCOUNTの保持\r\n\r\n{REPLACE_SQL}\r\n\r\n\tselect @err = @@ERROR,@row = @@ROWCOUNT\r\n\r\n\t/* エラーチェック */\r\n\tIF @err != 0\r\n\tBEGIN\r\n\t\t--エラー時の処理\r\n\tEND\r\n\tELSE\r\n\tBEGIN\r\n\t\tIF @row = 0\r\n\t\tBEGIN\r\n\t\t\t--該当データなし時の処理\r\n\t\tEND\r\n\t\tELSE\r\n\t\tBEGIN\r\n\t\t\t--エラーなし時の処理\r\n\t\t\tRETURN 0\r\n\t\tEND\r\n\tEND\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelectOutput2000 {
            get {
                return ((string)(this["TemplateSelectOutput2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\t/* ローカル変数の宣言 */\r\n\tDECLARE  @err\t\tint\t\t--@@ERRORの保持\r\n\t        ,@row\t\tint\t\t--@@ROWCOUNTの保持\r\n\r\n{REPLACE_SQL}\r\n\r\n\tselect @err = @@ERROR,@row = @@ROWCOUNT\r\n\r\n\t/* エラーチェック */\r\n\tIF @err != 0\r\n\tBEGIN\r\n\t\t--エラー時の処理\r\n\tEND\r\n\tELSE\r\n\tBEGIN\r\n\t\tIF @row = 0\r\n\t\tBEGIN\r\n\t\t\t--該当データなし時の処理\r\n\t\tEND\r\n\t\tELSE\r\n\t\tBEGIN\r\n\t\t\t--エラーなし時の処理\r\n\t\t\tRETURN 0\r\n\t\tEND\r\n\tEND\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateInsert2000 {
            get {
                return ((string)(this["TemplateInsert2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\t/* ローカル変数の宣言 */\r\n\tDECLARE  @err\t\tint\t\t--@@ERRORの保持\r\n\t        ,@row\t\tint\t\t--@@ROWCOUNTの保持\r\n\r\n{REPLACE_SQL}\r\n\r\n\tselect @err = @@ERROR,@row = @@ROWCOUNT\r\n\r\n\t/* エラーチェック */\r\n\tIF @err != 0\r\n\tBEGIN\r\n\t\t--エラー時の処理\r\n\tEND\r\n\tELSE\r\n\tBEGIN\r\n\t\tIF @row = 0\r\n\t\tBEGIN\r\n\t\t\t--該当データなし時の処理\r\n\t\tEND\r\n\t\tELSE\r\n\t\tBEGIN\r\n\t\t\t--エラーなし時の処理\r\n\t\t\tRETURN 0\r\n\t\tEND\r\n\tEND\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateUpdate2000 {
            get {
                return ((string)(this["TemplateUpdate2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\t/* ローカル変数の宣言 */\r\n\tDECLARE  @err\t\tint\t\t--@@ERRORの保持\r\n\t        ,@row\t\tint\t\t--@@ROWCOUNTの保持\r\n\r\n{REPLACE_SQL}\r\n\r\n\tselect @err = @@ERROR,@row = @@ROWCOUNT\r\n\r\n\t/* エラーチェック */\r\n\tIF @err != 0\r\n\tBEGIN\r\n\t\t--エラー時の処理\r\n\tEND\r\n\tELSE\r\n\tBEGIN\r\n\t\tIF @row = 0\r\n\t\tBEGIN\r\n\t\t\t--該当データなし時の処理\r\n\t\tEND\r\n\t\tELSE\r\n\t\tBEGIN\r\n\t\t\t--エラーなし時の処理\r\n\t\t\tRETURN 0\r\n\t\tEND\r\n\tEND\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateDelete2000 {
            get {
                return ((string)(this["TemplateDelete2000"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"IF EXISTS (SELECT * FROM sys.objects
           WHERE object_id = OBJECT_ID(N'{REPLACE_StoredProcedureName}')
           AND type = N'P')
    DROP PROCEDURE {REPLACE_StoredProcedureName}
GO")]
        public string DropProc2008 {
            get {
                return ((string)(this["DropProc2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool IsUdtTable {
            get {
                return ((bool)(this["IsUdtTable"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("valuelist")]
        public string UdtTableName {
            get {
                return ((string)(this["UdtTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelectOutput2008 {
            get {
                return ((string)(this["TemplateSelectOutput2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_CreateType}\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateInsert2008 {
            get {
                return ((string)(this["TemplateInsert2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_CreateType}\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateUpdate2008 {
            get {
                return ((string)(this["TemplateUpdate2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_CreateType} \r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateDelete2008 {
            get {
                return ((string)(this["TemplateDelete2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_CreateType}\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateMerge2008 {
            get {
                return ((string)(this["TemplateMerge2008"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("/******************************************************************************\r\n *    ｘｘｘｘｘシステム\r\n *    ＳＰ名      ：{REPLACE_StoredProcedureName}\r\n *    機能概要    ：{REPLACE_Comment}\r\n *    作成日      ：{REPLACE_SystemDate}\r\n *    作成者      ：Name\r\n *                                     Copyright xxxxxxxxxx Co.,Ltd. 2008\r\n *****************************************************************************/\r\n{REPLACE_CreateType}\r\n{REPLACE_DropProc}\r\n{REPLACE_Create} PROCEDURE {REPLACE_StoredProcedureName}\r\n{REPLACE_Delivery}\r\nAS\r\n\tSET NOCOUNT ON\r\n\r\n\tBEGIN TRY\r\n{REPLACE_SQL}\r\n\tEND TRY\r\n\r\n\tBEGIN CATCH\r\n\t\t--エラー処理を記述\r\n\tEND CATCH\r\n\r\nRETURN 0\r\nGO\r\n/********************************* ﾌｧｲﾙ終了 **********************************/")]
        public string TemplateSelect2008 {
            get {
                return ((string)(this["TemplateSelect2008"]));
            }
        }
    }
}

#pragma warning restore 1591
