/*
 * Runs after the base install as a custom action: it builds a Jet OLE DB connection string from
 * the DataSource parameter, opens and closes it through DataGateWay, then writes it as the only
 * connection string in Search.exe's config.
 */
using System.Collections.Generic;
using Search.Data;
using System.ComponentModel;
using System.Configuration.Install;
using System.Configuration;
 
namespace MyCustomAction
{
    /// <summary>
    /// 安装后执行此操作
    /// </summary>
     [RunInstaller(true)]
    public class MySetupAction : Installer
    {
         private string conn;

        /// <summary>
        /// install安装自定义操作
        /// </summary>
        /// <param name="stateSaver">保存操作环境状态的动态字典实例</param>
        public override void Install(System.Collections.IDictionary stateSaver)
        {
            base.Install(stateSaver);
            //参数targetdir为软件安装根目录，在安装配置时要进行配置
            string targetdir = Context.Parameters["targetdir"];
            //数据库路径
            string dataSource = Context.Parameters["DataSource"];
            // DataSource is appended unchanged, so an empty parameter leaves Data Source empty.
            conn = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD;Data Source=" + dataSource;
 
            //连接数据库
            DataGateWay.Instance.ConnectionString = conn;
            DataGateWay.Instance.OleDbConnect();
            DataGateWay.Instance.OleDbDisconnect();
 
            //打开执行文件配置
            System.Configuration.Configuration exeConfiguration = ConfigurationManager.OpenExeConfiguration(targetdir + "Search.exe");
            ConnectionStringSettings connStrSetting = new ConnectionStringSettings();
            connStrSetting.Name = "conn";
            connStrSetting.ConnectionString = conn;
            // Clearing first makes "conn" the file's only connection string.
            exeConfiguration.ConnectionStrings.ConnectionStrings.Clear();
            exeConfiguration.ConnectionStrings.ConnectionStrings.Add(connStrSetting);
 
            // Without Save, none of these edits reach the config file.
            exeConfiguration.Save();
        }
    }
}
