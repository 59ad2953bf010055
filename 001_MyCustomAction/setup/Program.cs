/*
 * Runs MySetupAction without an installer: each /name=value argument becomes an InstallContext
 * parameter, Install runs with an empty state table, and the config path under targetdir is
 * printed.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using MyCustomAction;

namespace Setup
{
    /// <summary>
    /// 代替安装程序调用自定义操作：用法 Setup.exe /targetdir=安装目录/ /DataSource=数据库路径
    /// </summary>
    class Program
    {
        static void Main(string[] args)
        {
            InstallContext context = new InstallContext();
            foreach (string arg in args)
            {
                // Only the first '=' splits, so a value may itself hold '='; an argument with no
                // '=' gets an empty value.
                string[] pair = arg.TrimStart('/').Split(new char[] { '=' }, 2);
                context.Parameters[pair[0]] = pair.Length > 1 ? pair[1] : "";
            }
            MySetupAction action = new MySetupAction();
            action.Context = context;
            action.Install(new Hashtable());
            Console.WriteLine("Install: " + context.Parameters["targetdir"] + "Search.exe.config");
        }
    }
}
