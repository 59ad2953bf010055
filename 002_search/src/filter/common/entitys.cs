/*
 * Holds the filter program's shared settings. Static fields are common to all code, while each new
 * entitys gets the default theme name, the program folder without its trailing separator, the
 * config file name and service URLs from App.config. setBackInfo builds the theme colour table.
 */
using System;
using System.Collections;
using System.Configuration;
using System.Windows.Forms;

namespace filter.common
{
    class entitys
    {
        /// <summary>
        /// 号码位数
        /// </summary>
        public static String bits = "3";

        /// <summary>
        /// 错误行背景色
        /// </summary>
        public static String errorStr = "#FFC0C0";

        /// <summary>
        /// 当前打开的子表单
        /// </summary>
        public static Form fatherForm;

        /// <summary>
        /// 默认主题
        /// </summary>
        public String blackStr = "blue";

        /// <summary>
        /// 程序所在目录，配置文件在其下的 config 目录
        /// </summary>
        public String rootUrl = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\');

        /// <summary>
        /// 配置文件名
        /// </summary>
        public String filterText = "filter.txt";

        // 接口地址，取自程序配置 App.config
        public String postUrl = ConfigurationManager.AppSettings["postUrl"];
        /// <summary>
        /// Each URL is read when an entitys is created; a key missing from appSettings leaves its
        /// field null.
        /// </summary>
        public String postDjUrl = ConfigurationManager.AppSettings["postDjUrl"];
        public String loginUrl = ConfigurationManager.AppSettings["loginUrl"];
        public String registerUrl = ConfigurationManager.AppSettings["registerUrl"];
        public String yzmUrl = ConfigurationManager.AppSettings["yzmUrl"];

        /// <summary>
        /// 主题颜色
        /// </summary>
        /// <returns></returns>
        public Hashtable setBackInfo()
        {
            // Values are HTML-style hex colour strings keyed by element name.
            Hashtable blue = new Hashtable();
            blue.Add("BackColor", "#DCE8F5");
            blue.Add("Button", "#F0F6FC");
            blue.Add("Label", "#FFFFFF");
            blue.Add("selectVal", "#3A7BC8");
            blue.Add("font_s", "#FFFFFF");
            blue.Add("panel_tzurl", "#2F6DB5");
            blue.Add("panel_t_rc", "#C3D8EF");
            blue.Add("panel_t_rc_font", "#1F3F66");
            blue.Add("chd_panel_bk", "#EEF4FB");
            blue.Add("panel_frame", "#9DBCE0");

            // Themes are keyed by name, and "blue" matches blackStr's default; a fresh table is
            // built on every call, and Hashtable.Add throws if a key is repeated.
            Hashtable result = new Hashtable();
            result.Add("blue", blue);
            return result;
        }
    }
}
