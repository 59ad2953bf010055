/*
 * Supports a WinForms number-filter tool: it sets and reads checkboxes, combo boxes, spinners and
 * grids on a passed-in Form, builds combinations and permutations, tallies values across rows, and
 * posts login and registration forms through filtercom. No state is kept between calls, and
 * entitys.bits, the digit count, steers combo lists, field counts and hidden controls. classSorts
 * asks filtertool for per-value counts, pads and orders them, and moreSorts and moreCountSorts
 * join those into labeled '|' reports. termSearch rebuilds a TabControl with a result page and one
 * page per level, and termSelectGetData later reads those pages back by page name and column
 * position.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Drawing;
using System.Collections;
using System.IO;

namespace filter.common
{
    /// <summary>
    /// The class declares no fields, so each method works only on its arguments, the controls of
    /// the form it is given and entitys.bits, and an instance can be created freely.
    /// </summary>
    class funclass
    {
        //加载checkbox值
        public void loadBoxVal(Form form,string val)
        {
            // Each character of val is one checkbox suffix: val "135" hands chk_1, chk_3 and chk_5
            // to fuzhiCheckBox with "1", so only single-character suffixes can be addressed this
            // way.
            filtercom common = new filtercom();

            // An empty string touches nothing; a null val passes this test and then throws
            // NullReferenceException at val.Length.
            if (val != string.Empty)
            {
                string a = "";
                for (int i = 0; i < val.Length; i++)
                {
                    a = val.Substring(i, 1);

                    common.fuzhiCheckBox(form, "chk_" + a, "1");
                }
            }
        }
        //加载比重值
        public void loadHzBoxVal(Form form, string val)
        {
            filtercom common = new filtercom();

            if (val != string.Empty)
            {
                string[] a;
                // A comma takes precedence over a space: if any comma is present the value is
                // split only on commas, so "3,12" and "3 12" both address chk_3 and chk_12, but a
                // mixed "3, 12" yields the suffix " 12" with its leading space.
                if (val.IndexOf(',') > -1)
                {
                    a = val.Split(',');
                }
                else
                {
                    a = val.Split(' ');
                }

                // Empty pieces from doubled separators still produce the bare name "chk_".
                for (int i = 0; i < a.Length; i++)
                {
                    common.fuzhiCheckBox(form, "chk_" + a[i], "1");
                }
            }
        }
        //全选
        public void allSel(Form form)
        {
            // Only direct children of the form are visited, so checkboxes nested in panels or
            // group boxes are not reached; the same holds for the other checkbox sweeps below.
            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    if (cb.Checked == false)
                    {
                        cb.Checked = true;
                    }
                }
            }
        }
        //反选
        public void fanSel(Form form)
        {
            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    // Each top-level box is inverted on its own, so a mix of checked and unchecked
                    // boxes ends up with every state flipped.
                    if (cb.Checked == false)
                    {
                        cb.Checked = true;
                    }
                    else
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //清空
        public void clearSel(Form form)
        {
            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    if (cb.Checked == true)
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //选择大值
        public void selMax(Form form,int num)
        {
            // Every top-level checkbox's Text must parse as an integer; a box with text such as
            // "a" makes Convert.ToInt32 throw FormatException and stops the sweep partway, leaving
            // earlier boxes already changed.
            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    // num is an inclusive lower bound: with num 5, boxes 5 to 9 end checked and 0
                    // to 4 cleared, whatever their earlier state.
                    if (Convert.ToInt32(cb.Text) >= num)
                    {
                        cb.Checked = true;
                    }
                    else
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //选择小值
        public void selMin(Form form, int num)
        {
            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    // Strictly below num, so selMax and selMin with the same num split the boxes
                    // without overlap, e.g. num 5 checks 0 to 4 here.
                    if (Convert.ToInt32(cb.Text) < num)
                    {
                        cb.Checked = true;
                    }
                    else
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //选择奇数
        public void selOdd(Form form)
        {
            filtercom common = new filtercom();

            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    // The test is delegated to judegPrimeNum on the parsed text; boxes for which
                    // it returns true are checked and all others cleared.
                    if (common.judegPrimeNum(Convert.ToInt32(cb.Text)))
                    {
                        cb.Checked = true;
                    }
                    else
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //选择偶数
        public void selEven(Form form)
        {
            filtercom common = new filtercom();

            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    // Same sweep with the judegPrimeNum result negated, so it checks exactly the
                    // boxes selOdd clears.
                    if (!common.judegPrimeNum(Convert.ToInt32(cb.Text)))
                    {
                        cb.Checked = true;
                    }
                    else
                    {
                        cb.Checked = false;
                    }
                }
            }
        }
        //获取选择的checkbox值
        public string getChkVal(Form form,string t)
        {
            // Returns the empty string when nothing is checked; t is only examined when at least
            // one box is checked.
            string val = "";

            List<string> lData = new List<string>();

            foreach (Control c in form.Controls)
            {
                if (c is CheckBox)
                {
                    CheckBox cb = c as CheckBox;

                    if (cb.Checked)
                    {
                        lData.Add(cb.Text);
                    }
                }
            }

            if (lData.Count > 0)
            {
                // Texts are sorted as strings, not numbers, before joining: checked boxes "2",
                // "10" and "5" give "10 2 5" when t is "hz" and "1025" otherwise.
                lData.Sort();

                if (t.Equals("hz"))
                {
                    val = string.Join(" ", lData);
                }
                else
                {
                    // Any t other than "hz" joins with no separator, which loadBoxVal can read
                    // back only when every text is a single character.
                    val = string.Join("", lData);
                }
            }

            return val;
        }
        //设置号码排序下拉框值
        public void fzOutNumComboxInfo(Form forms, string names)
        {
            filtercom common = new filtercom();

            // entitys.bits must be a numeric string, or int.Parse throws; with bits 3 the pool
            // below is "0" to "3".
            int bits = int.Parse(entitys.bits);

            List<KeyValuePair<string, string>> d = new List<KeyValuePair<string, string>>();
            List<KeyValuePair<string, string>> d2 = new List<KeyValuePair<string, string>>();
            List<KeyValuePair<string, string>> d3 = new List<KeyValuePair<string, string>>();
            List<KeyValuePair<string, string>> d4 = new List<KeyValuePair<string, string>>();

            string[] strBall = new string[bits+1];
            for (int i = 0; i <= bits; i++)
            {
                strBall[i] = i.ToString();
            }

            // getGroup with n equal to the pool length returns every non-empty combination in pool
            // order, sized 1 to bits+1: for bits 3 that is
            // "0","1","2","3","01",...,"23","012",...,"0123", 15 entries (2^4 − 1).
            string[] strArray = getGroup(strBall.Length, strBall);

            // Four separate lists are filled with the same pairs so that each of the four combo
            // boxes receives its own list instance.
            for (int i = 0; i < strArray.Length; i++)
            {
                d.Add(new KeyValuePair<string, string>(strArray[i], strArray[i]));
                d2.Add(new KeyValuePair<string, string>(strArray[i], strArray[i]));
                d3.Add(new KeyValuePair<string, string>(strArray[i], strArray[i]));
                d4.Add(new KeyValuePair<string, string>(strArray[i], strArray[i]));
            }

            // The default is the sample for the current bits, e.g. "123" for 3, which is also one
            // of the generated combinations; for a bits value outside 2 to 5 it is null.
            string defaults = getComboxDefaults();

            // Targets are named by suffix, so names "x" addresses x_out_1 through x_out_4.
            common.loadComboxInfo(forms, names + "_out_1", d, defaults);
            common.loadComboxInfo(forms, names + "_out_2", d2, defaults);
            common.loadComboxInfo(forms, names + "_out_3", d3, defaults);
            common.loadComboxInfo(forms, names + "_out_4", d4, defaults);
        }
        //设置号码排序下拉框值
        public void fzOutNumComboxInfo_up(Form forms, string names)
        {
            filtercom common = new filtercom();

            // Single-combo variant: the same combination list and default go to the one control
            // named exactly names, as selLoadNum does for out_1 and out_2.
            List<KeyValuePair<string, string>> d = new List<KeyValuePair<string, string>>();

            int bits = int.Parse(entitys.bits);

            string[] strBall = new string[bits + 1];
            for (int i = 0; i <= bits; i++)
            {
                strBall[i] = i.ToString();
            }

            string[] strArray = getGroup(strBall.Length, strBall);

            for (int i = 0; i < strArray.Length; i++)
            {
                d.Add(new KeyValuePair<string, string>(strArray[i], strArray[i]));
            }

            string defaults = getComboxDefaults();

            common.loadComboxInfo(forms, names , d, defaults);
        }
        //获取样本默认值
        public string getComboxDefaults()
        {
            string val = "";

            string bitVal = entitys.bits;

            Hashtable hTable = new Hashtable();

            hTable.Add("2", "12");
            hTable.Add("3", "123");
            hTable.Add("4", "1234");
            hTable.Add("5", "12345");

            // Hashtable indexing returns null for a missing key, so a bits value other than "2" to
            // "5" yields null rather than throwing; otherwise the result is the digits 1 up to
            // bits, e.g. "1234" for "4".
            val = (string)hTable[bitVal];

            return val;
        }
        //设置号码组
        public void setHmDomainUpDown(Form forms,string names)
        {
            filtercom common = new filtercom();

            // Fixed list of the 101 strings "0" to "100", with 0 passed on as the default
            // argument.
            string[] val = new string[101];

            for (int i = 0; i <= 100; i++)
            {
                val[i] = i.ToString();
            }

            common.loadDomainUpDownInfo(forms, names, val, 0);
        }

        public void setHmDomainUpDown(Form forms, string names,int sNum,int leg,int defaultVal)
        {
            filtercom common = new filtercom();

            // leg consecutive values starting at sNum: sNum 1 with leg 10 gives "1" to "10". sNum
            // is a by-value parameter, so the caller's variable is unchanged, and a leg of 0
            // yields an empty list.
            string[] val = new string[leg];

            for (int i = 0; i < leg; i++)
            {
                val[i] = sNum.ToString();
                sNum = sNum + 1;
            }

            common.loadDomainUpDownInfo(forms, names, val, defaultVal);
        }

        public void setDomainUpDown(Form forms, string names, int selVal)
        {
            filtercom common = new filtercom();

            // Fixed list "0" to "1000" (1001 entries); selVal goes through untouched as the
            // default argument.
            string[] val = new string[1001];

            for (int i = 0; i <= 1000; i++)
            {
                val[i] = i.ToString();
            }

            common.loadDomainUpDownInfo(forms, names, val, selVal);
        }

        public void hmAddDataGv(Form form, string names)
        {
            // Dispatches on the group name to decide which text boxes make up one entry:
            // hmAddGvData gets the grid name, the field names and the output combo name from
            // setOutList, and each listed text box is then set to "". A name matching no branch
            // does nothing.
            filtercom common = new filtercom();

            string bits = entitys.bits;

            string outTj = "";

            Hashtable hTable = setOutList();
            // Branch order matters because several tests are substring matches: any name
            // containing "lmhc" or "dmz_dmz" lands here. The name itself must be a key of
            // setOutList, e.g. "dmz_dmz_0_2" maps to lmzu_out_2; a name missing from it makes
            // hTable[names] null and ToString throws NullReferenceException.
            if (names.Equals("dw_0_lm") || names.IndexOf("dmz_dmz") > -1 || names.Equals("lmj_lmjw_0") || names.IndexOf("lmc_lmc_0") > -1 || names.IndexOf("lmc_lmcj_0") > -1 || names.IndexOf("lmhc") > -1 || names.IndexOf("lmh_lmhw_0") > -1)
            {
                string[] name1 = new string[1];
                name1[0] = names;
                outTj = hTable[names].ToString();
                common.hmAddGvData(form, names, name1, outTj);
                common.fuzhiTextBox(form, names, "");
            }
            else if (names.Equals("lmh_lmhw") || names.Equals("lmc_lmc") || names.Equals("lmj_lmjw"))
            {
                // Three pair fields per group, named by position pair: "lmc_lmc" reads lmc_lmc_12,
                // lmc_lmc_13 and lmc_lmc_23.
                string[] name1 = new string[3];
                name1[0] = names + "_12";
                name1[1] = names + "_13";
                name1[2] = names + "_23";
                outTj = hTable[names].ToString();
                common.hmAddGvData(form, names, name1, outTj);

                for (int i = 0; i < name1.Length; i++)
                {
                    common.fuzhiTextBox(form, name1[i], "");
                }
            }
            else if (names.IndexOf("dw_0_fs") > -1 || names.Equals("dz_0_0") || names.Equals("lmh_lmhw_dz") || names.Equals("lmc_lmc_dz") || names.Equals("lmc_lmcj_dz") || names.Equals("lmj_lmjw_dz"))
            {
                // One field per digit position, counted from entitys.bits: with bits 3, "dz_0_0"
                // reads dz_0_0_0, dz_0_0_1 and dz_0_0_2.
                int bit = int.Parse(bits);
                string[] name1 = new string[bit];

                for (int i = 0; i < bit; i++)
                {
                    name1[i] = names + "_" + i.ToString();
                }

                outTj = hTable[names].ToString();
                common.hmAddGvData(form, names, name1, outTj);

                for (int i = 0; i < name1.Length; i++)
                {
                    common.fuzhiTextBox(form, name1[i], "");
                }
            }
            else if (names.Equals("fjs_0_0"))
            {
                // A fixed pair of fields, fjs_0_0_0 and fjs_0_0_1, whatever the digit count.
                string[] name1 = new string[2];
                name1[0] = names + "_0";
                name1[1] = names + "_1";

                outTj = hTable[names].ToString();
                common.hmAddGvData(form, names, name1, outTj);

                for (int i = 0; i < name1.Length; i++)
                {
                    common.fuzhiTextBox(form, name1[i], "");
                }
            }

        }

        public Hashtable setOutList()
        {
            // Maps each input group name to the output combo that supplies its ordering; several
            // groups share one output, e.g. dw_0_lm, dmz_dmz_0_1, lmc_lmc_0, dw_0_fs_1 and dz_0_0
            // all use lmzu_out_1. Hashtable.Add throws on a repeated key, so each name may appear
            // only once here.
            Hashtable hTable = new Hashtable();

            hTable.Add("dw_0_lm", "lmzu_out_1");
            hTable.Add("dmz_dmz_0_1", "lmzu_out_1");
            hTable.Add("lmh_lmhw", "lmzu_out_2");
            hTable.Add("dmz_dmz_0_2", "lmzu_out_2");
            hTable.Add("lmc_lmc", "lmzu_out_3");
            hTable.Add("dmz_dmz_0_3", "lmzu_out_3");
            hTable.Add("lmj_lmjw", "lmzu_out_4");
            hTable.Add("lmj_lmjw_0", "lmzu_out_4");
            hTable.Add("dmz_dmz_0_4", "lmzu_out_3");
            hTable.Add("lmc_lmc_0", "lmzu_out_1");
            hTable.Add("lmc_lmcj_0", "lmzu_out_2");
            hTable.Add("lmhc_lmhc_0", "lmzu_out_3");
            hTable.Add("lmhc_lmhcj_0", "lmzu_out_4");
            hTable.Add("dw_0_fs_1", "lmzu_out_1");
            hTable.Add("dw_0_fs_2", "lmzu_out_3");
            hTable.Add("lmh_lmhw_0_1", "lmzu_out_2");
            hTable.Add("lmh_lmhw_0_2", "lmzu_out_4");
            hTable.Add("dz_0_0", "lmzu_out_1");
            hTable.Add("fjs_0_0", "lmzu_out_2");
            hTable.Add("lmh_lmhw_dz", "lmzu_out_3");
            hTable.Add("lmc_lmc_dz", "lmzu_out_4");
            hTable.Add("lmc_lmcj_dz", "lmzu_out_5");
            hTable.Add("lmj_lmjw_dz", "lmzu_out_6");

            return hTable;
        }

        public Dictionary<string, string> judegLogin(string names,string pwd)
        {
            Dictionary<string, string> d = new Dictionary<string, string>();

            entitys en = new entitys();

            filtercom common = new filtercom();

            // Both fields are percent-encoded with Uri.EscapeDataString, so characters such as &,
            // = or spaces in a name or password cannot split the form body; the URL comes from a
            // new entitys instance.
            string result = common.HttpPost(en.loginUrl, "name=" + Uri.EscapeDataString(names) + "&pwd=" + Uri.EscapeDataString(pwd) );

            // The reply text goes straight to jsonToList; the empty dictionary created above is
            // simply replaced by its result.
            d = common.jsonToList(result);

            return d;
        }
        public Dictionary<string, string> judegRegister(string names, string pwd,string phone,string yzm,string invote)
        {
            Dictionary<string, string> d = new Dictionary<string, string>();

            entitys en = new entitys();

            filtercom common = new filtercom();

            // Same form-encoded POST as judegLogin, with five fields: name, pwd, phone, invote and
            // yzm, each escaped separately.
            string result = common.HttpPost(en.registerUrl, "name=" + Uri.EscapeDataString(names) + "&pwd=" + Uri.EscapeDataString(pwd) + "&phone=" + Uri.EscapeDataString(phone) + "&invote=" + Uri.EscapeDataString(invote) + "&yzm=" + Uri.EscapeDataString(yzm));

            d = common.jsonToList(result);

            return d;
        }
        public Dictionary<string, string> getYzmRegister(string phone)
        {
            Dictionary<string, string> d = new Dictionary<string, string>();

            entitys en = new entitys();

            filtercom common = new filtercom();

            // Sends only the escaped phone number to yzmUrl and returns the parsed reply as-is.
            string result = common.HttpPost(en.yzmUrl, "phone=" + Uri.EscapeDataString(phone));

            d = common.jsonToList(result);

            return d;
        }

        public string[] importData()
        {
            // Returns a two-slot array: [0] the whole file text and [1] the file name without its
            // folder. Both stay null when the dialog is cancelled, because FileName is then empty.
            string[] strAll = new string[2];

            OpenFileDialog openFile = new OpenFileDialog();
            // The dialog result itself is not checked; only FileName decides whether a file is
            // read.
            openFile.ShowDialog();

            if (openFile.FileName.Length > 0)
            {
                // StreamReader detects a byte-order mark and otherwise decodes as UTF-8, so a file
                // in another encoding without a mark is read as UTF-8.
                StreamReader sr = new StreamReader(openFile.FileName);

                String linestr = sr.ReadToEnd();
                sr.Close();

                strAll[0] = linestr;
                strAll[1] = openFile.SafeFileName;
            }

            return strAll;
        }

        public void exportData(string val)
        {
            // An empty string opens no dialog at all.
            if (val.Length > 0)
            {
                SaveFileDialog saveFile = new SaveFileDialog();
                saveFile.Filter = "(*.txt)|*.txt|(*.*)|*.*";
                // The suggested name is 文件 followed by a yyyyMMddHHmm timestamp and .txt.
                saveFile.FileName = "文件" + DateTime.Now.ToString("yyyyMMddHHmm") + ".txt";

                if (saveFile.ShowDialog() == DialogResult.OK)
                {
                    // append is false, so an existing file chosen in the dialog is overwritten;
                    // StreamWriter writes UTF-8 without a byte-order mark.
                    StreamWriter sw = new StreamWriter(saveFile.FileName, false);
                    sw.Write(val);
                    sw.Close();
                }
            }
        }

        /// <summary>
        /// 杀重号
        /// </summary>
        /// <returns></returns>
        public string gToDinfo(string val, char fg)
        {
            string strVal = "";

            List<string> lData = new List<string>();

            if (val.Length > 0)
            {
                string[] strCloud = val.Split(fg);
                int i = 0;

                while (i < strCloud.Length)
                {
                    i++;
                }


            }

            return strVal;
        }
        /// <summary>
        /// 重号
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public string dToGinfo(string val, char fg)
        {
            // Collapses entries that differ only in the order of their pieces: each entry split on
            // fg is broken up by stringToList, its pieces sorted and rejoined with no separator,
            // and only the first occurrence of each sorted form is kept, in input order. The
            // output holds the sorted forms, not the originals, joined again by fg; an empty val
            // returns "".
            filtercom common = new filtercom();

            string outVal = "";

            List<string> lData = new List<string>();

            if (val.Length > 0)
            {
                string[] strCloud = val.Split(fg);

                for (int i = 0; i < strCloud.Length; i++)
                {
                    List<string> vArray = common.stringToList(strCloud[i]);

                    vArray.Sort();

                    string strHao = string.Join("", vArray);

                    // List.IndexOf makes each duplicate check a linear scan, so the whole pass
                    // grows with the square of the number of entries.
                    if (lData.IndexOf(strHao) < 0)
                    {
                        lData.Add(strHao);
                    }
                }

                outVal = string.Join(fg.ToString(), lData);
            }

            return outVal;
        }

        /// <summary>
        /// 杀重号
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public List<string> countBeMixedData(List<string> cData,int num_1,int num_2)
        {
            List<string> reData = new List<string>();

            filtercom common = new filtercom();

            // len is just the number of rows in cData.
            int len = (from string s in cData select s).Count();

            if (cData.Count > 0)
            {
                // Counts come from dealWithDataNum, which tallies every space-separated token over
                // all rows, so a token repeated inside one row counts more than once.
                Dictionary<string, int> dData = dealWithDataNum(cData);

                string strHao = "";
                foreach (KeyValuePair<string, int> dv in dData)
                {
                    // A token seen exactly len times is always kept. Otherwise len minus its count
                    // must fall within num_1 to num_2 inclusive: with 10 rows, a token seen 7
                    // times gives 3 and survives a 2 to 4 range, while one seen 9 times gives 1
                    // and does not.
                    if (dv.Value == len)
                    {
                        reData.Add(dv.Key);
                    }
                    else
                    {
                        if ((len - dv.Value) >= num_1 && (len - dv.Value) <= num_2)
                        {
                            reData.Add(dv.Key);
                        }
                    }
                }
            }

            return reData;
        }

        /// <summary>
        /// 杀重号
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public List<string> countBeMixedData(List<string> cData, int zsnum_1, int zsnum_2, int zlnum_1, int zlnum_2)
        {
            List<string> reData = new List<string>();

            filtercom common = new filtercom();

            int len = (from string s in cData select s).Count();

            if (cData.Count > 0)
            {
                // Counting works as in the three-argument overload, with the same rule that a
                // token seen exactly len times is always kept.
                Dictionary<string, int> dData = dealWithDataNum(cData);

                string strHao = "";
                foreach (KeyValuePair<string, int> dv in dData)
                {
                    if (dv.Value == len)
                    {
                        reData.Add(dv.Key);
                    }
                    else
                    {
                        // Keys are put into classes by the length of what dealWitRepeathStrSortVal
                        // returns for them: length 1 or 2 uses the zs range and length 3 uses the
                        // zl range. Any other length, including empty, keeps the key only when it
                        // occurs len times.
                        strHao = common.dealWitRepeathStrSortVal(dv.Key, "");

                        if ((strHao.Length > 0 && strHao.Length <= 2))
                        {
                            // Both ranges are inclusive and apply to len minus the occurrence
                            // count, as in the three-argument overload.
                            if ((len - dv.Value) >= zsnum_1 && (len - dv.Value) <= zsnum_2)
                            {
                                reData.Add(dv.Key);
                            }
                        }
                        if ((strHao.Length == 3))
                        {
                            if ((len - dv.Value) >= zlnum_1 && (len - dv.Value) <= zlnum_2)
                            {
                                reData.Add(dv.Key);
                            }
                        }
                    }
                }
            }

            return reData;
        }

        /// <summary>
        /// 排除值
        /// </summary>
        public List<string> excludeData(List<string> AData, List<string> BData)
        {
            // Keeps the A entries absent from B, preserving A's order and its duplicates: A
            // [1,1,2] with B [2] gives [1,1]. Each lookup scans B, so the cost grows with A.Count
            // × B.Count.
            List<string> reData = new List<string>();

            if (AData.Count > 0)
            {
                foreach (string s in AData)
                {
                    if (BData.IndexOf(s) < 0)
                    {
                        reData.Add(s);
                    }
                }
            }

            return reData;
        }

        /// <summary>
        /// 处理空格,逗号值
        /// </summary>
        /// <returns></returns>
        public List<string> joinData(List<string> cData,char fg)
        {
            // Splits every row on fg and keeps each piece once, in first-seen order: ["1,2",
            // "2,3"] with ',' gives [1,2,3]. Empty pieces from doubled or trailing separators are
            // kept too, as a single "" entry.
            List<string> reData = new List<string>();

            int len = (from string s in cData select s).Count();

            if (cData.Count > 0)
            {
                foreach (string cs in cData)
                {
                    string[] sArry = cs.Split(fg);

                    for (int i = 0; i < sArry.Length; i++)
                    {
                        if (reData.IndexOf(sArry[i]) < 0)
                        {
                            reData.Add(sArry[i]);
                        }
                    }
                }
            }

            return reData;
        }

        /// <summary>
        /// 处理出现号码字典出现次数
        /// </summary>
        public Dictionary<string, int> dealWithDataNum(List<string> cdata)
        {
            // Each row is trimmed at its ends and split on single spaces, so inner double spaces
            // create empty tokens that are counted under the key "". Rows ["1 2", "2 3"] give 1→1,
            // 2→2 and 3→1, and a null row throws.
            List<string> cdataArry = new List<string>();
            Dictionary<string, int> dic = new Dictionary<string, int>();
            foreach (var item in cdata)
            {
                string[] arry = item.Trim().Split(' ');

                for (int a = 0; a < arry.Length; a++)
                {
                    cdataArry.Add(arry[a]);
                }
            }

            foreach (var s in cdataArry)
            {
                if (!dic.ContainsKey(s))
                {
                    dic.Add(s, 1);
                }
                else
                {
                    dic[s] += 1;
                }
            }

            return dic;
        }

        /// <summary>
        /// 判断是否为数字
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public bool isnumeric(String str)
        {
            // Only ASCII digits 0 to 9 pass; a sign, decimal point, space or full-width digit
            // fails. An empty string returns true because the loop never runs, and null throws at
            // str.Length.
            char[] c = new char[str.Length];
            c = str.ToCharArray();
            for (int i = 0; i < c.Length; i++)
            {
                if (c[i] < '0' || c[i] > '9') return false;
            }
            return true;
        }
        //获取直选值
        public List<string> getDirectInfo()
        {
            List<string> reData = new List<string>();

            // '!' separates positions and ',' the choices within one, so three positions each
            // offering 0 to 9 produce the 1000 strings "000" to "999" in ascending order.
            string strVal = "0,1,2,3,4,5,6,7,8,9!0,1,2,3,4,5,6,7,8,9!0,1,2,3,4,5,6,7,8,9";
            string[] aryVal = strVal.Split('!');

            int selecCount = aryVal.Length;
            int allCount = 1;

            string[] arrTemp = new string[selecCount];

            // allCount, 1, is passed as getDirectData's starting position, and selecCount, the
            // number of positions, as its last position.
            getDirectData(ref reData, aryVal, allCount, arrTemp, selecCount);

            return reData;
        }
        private void getDirectData(ref List<string> cData, string[] allBall, int selecCount, string[] arrTemp, int bits)
        {
            // selecCount is the 1-based position being filled and bits the last position. Each
            // choice for that position is written into arrTemp and then either recursed on for the
            // next position or, at the last one, the full arrTemp is joined and added. arrTemp is
            // shared by all branches, but each call writes only its own slot, so the earlier slots
            // stay valid.
            string[] aryVal = allBall[selecCount - 1].Split(',');

            int vCount = aryVal.Length;

            for (int i = 1; i <= vCount; i++)
            {
                arrTemp[selecCount - 1] = aryVal[i - 1];

                if (selecCount < bits)
                {
                    getDirectData(ref cData, allBall, (selecCount + 1), arrTemp, bits);
                }
                else
                {
                    cData.Add(string.Join("", arrTemp));
                }
            }
        }

        //类集集算数组
        public string[] classSorts(string[] val, string t, string names)
        {
            // Dispatches on names to one filtertool counter that yields a count per value over the
            // rows in val; an unknown name, or an empty val, leaves the result {null, null}.
            filtertool common = new filtertool();

            string[] reVal = new string[2];

            Dictionary<string, int> vRule = new Dictionary<string, int>();

            if (val.Length != 0)
            {
                if (names.Equals("dm"))
                {
                    vRule = common.dmSorts(val);
                }
                else if (names.Equals("dw_0"))
                {
                    vRule = common.dwSorts(val, 0);
                }
                else if (names.Equals("dw_1"))
                {
                    vRule = common.dwSorts(val, 1);
                }
                else if (val[0].Length >= 3 && names.Equals("dw_2"))
                {
                    vRule = common.dwSorts(val, 2);
                }
                else if (names.Equals("lmhw"))
                {
                    vRule = common.lmhwSorts(val);
                }
                else if (names.Equals("lmjw"))
                {
                    vRule = common.lmjwSorts(val);
                }
                else if (names.Equals("rylmcj"))
                {
                    vRule = common.rylmcSorts(val, 1);
                }
                else if (names.Equals("rylmc"))
                {
                    vRule = common.rylmcSorts(val, 0);
                }
                else if (names.Equals("rylmhcj"))
                {
                    vRule = common.lmhc(val, 1);
                }
                else if (names.Equals("rylmhc"))
                {
                    vRule = common.lmhc(val, 0);
                }
                else if (names.Equals("hw"))
                {
                    vRule = common.hwSorts(val);
                }
                else if (names.Equals("kd"))
                {
                    vRule = common.kdSorts(val);
                }
                else if (names.Equals("hkh"))
                {
                    vRule = common.hkhSorts(val);
                }
                else if (names.Equals("hkc"))
                {
                    vRule = common.hkcSorts(val);
                }
                else if (names.Equals("lmh_01"))
                {
                    vRule = common.lmhSorts(val, 0, 1);
                }
                else if (val[0].Length >= 3 && names.Equals("lmh_02"))
                {
                    vRule = common.lmhSorts(val, 0, 2);
                }
                else if (val[0].Length >= 3 && names.Equals("lmh_12"))
                {
                    vRule = common.lmhSorts(val, 1, 2);
                }
                else if (names.Equals("lmc_01"))
                {
                    vRule = common.lmcSorts(val, 0, 1);
                }
                else if (val[0].Length >= 3 && names.Equals("lmc_02"))
                {
                    vRule = common.lmcSorts(val, 0, 2);
                }
                else if (val[0].Length >= 3 && names.Equals("lmc_12"))
                {
                    vRule = common.lmcSorts(val, 1, 2);
                }
                else if (names.Equals("lmj_01"))
                {
                    vRule = common.lmjSorts(val, 0, 1);
                }
                else if (val[0].Length >= 3 && names.Equals("lmj_02"))
                {
                    vRule = common.lmjSorts(val, 0, 2);
                }
                else if (val[0].Length >= 3 && names.Equals("lmj_12"))
                {
                    vRule = common.lmjSorts(val, 1, 2);
                }
                else if (names.Equals("rylm"))
                {
                    vRule = common.rylmSorts(val);
                }
                

                // Every single digit 0 to 9 (or, for rylm, every two-digit pair 00 to 99) missing
                // from the counts is added with 0, so the output always lists the full range; keys
                // outside that range that filtertool returns are left as they are.
                if (vRule.Count > 0)
                {
                    if (!names.Equals("rylm"))
                    {
                        if (t.Equals("1"))
                        {
                            for (int v = 0; v < 10; v++)
                            {
                                if (!vRule.ContainsKey(v.ToString()))
                                {
                                    vRule.Add(v.ToString(), 0);
                                }
                            }
                        }
                        else
                        {
                            for (int v = 9; v >= 0; v--)
                            {
                                if (!vRule.ContainsKey(v.ToString()))
                                {
                                    vRule.Add(v.ToString(), 0);
                                }
                            }
                        }
                    }
                    else
                    {
                        if (t.Equals("1"))
                        {
                            string vKey = "";
                            for (int i = 0; i < 10; i++)
                            {
                                for (int j = 0; j < 10; j++)
                                {
                                    vKey = i.ToString() + j.ToString();

                                    if (!vRule.ContainsKey(vKey))
                                    {
                                        vRule.Add(vKey, 0);
                                    }
                                }
                            }
                        }
                        else
                        {
                            string vKey = "";
                            for (int i = 9; i >= 0; i--)
                            {
                                for (int j = 9; j >= 0; j--)
                                {
                                    vKey = i.ToString() + j.ToString();

                                    if (!vRule.ContainsKey(vKey))
                                    {
                                        vRule.Add(vKey, 0);
                                    }
                                }
                            }
                        }
                    }

                    Dictionary<string, int> vRuleAll = new Dictionary<string, int>();

                    if (t.Equals("1"))
                    {
                        // Sorted by count descending, with ties by key ascending when t is "1" and
                        // descending otherwise. With counts 1→5, 3→5, 7→2 and t "1" the keys read
                        // 1,3,7,0,2,4,5,6,8,9, and with another t 3,1,7,9,8,6,5,4,2,0. Keys
                        // compare as strings, which matches numeric order only for keys of equal
                        // width.
                        vRuleAll = vRule.OrderByDescending(o => o.Value).ThenBy(i => i.Key).ToDictionary(i => i.Key, o => o.Value);
                    }
                    else
                    {
                        vRuleAll = vRule.OrderByDescending(o => o.Value).ThenByDescending(i => i.Key).ToDictionary(i => i.Key, o => o.Value);
                    }

                    List<string> strKey = new List<string>();
                    List<string> strKeyTJ = new List<string>();

                    foreach (KeyValuePair<string, int> item in vRuleAll)
                    {
                        strKey.Add(item.Key);
                        // Each annotated entry carries a trailing space, e.g. "1(5) ". The digit
                        // result therefore joins as "1370245689" and the annotated one as "1(5)
                        // 3(5) 7(2) 0(0) ..."; for rylm the extra " " separator leaves two spaces
                        // between annotated pairs.
                        strKeyTJ.Add(item.Key + "(" + item.Value.ToString() + ") ");
                    }
                    if (strKey.Count > 0 && strKeyTJ.Count > 0)
                    {
                        if (!names.Equals("rylm"))
                        {
                            reVal[0] = string.Join("", strKey);
                            reVal[1] = string.Join("", strKeyTJ);
                        }
                        else
                        {
                            reVal[0] = string.Join(" ", strKey);
                            reVal[1] = string.Join(" ", strKeyTJ);
                        }
                    }
                }
            }

            return reVal;
        }

        //加术号码值
        public string[] moreSorts(string[] val, string t)
        {
            // Builds the report as two parallel lists, plain values and values with counts, and
            // joins each list's sections with '|'. Every classSorts call rescans all rows on its
            // own.
            filtertool common = new filtertool();

            string[] reVal = new string[2];

            //号码位数
            string bitNum = val.Length != 0 ? val[0].Length.ToString() : "";

            //出现次数
            Dictionary<string, int> vRule = new Dictionary<string, int>();

            if (val.Length != 0)
            {
                // A first entry of "" returns {null, null} without building any section.
                if (!"".Equals(val[0]))
                {
                    //总行数
                    string vNum = val.Length.ToString();

                    List<string> vKey = new List<string>();
                    List<string> vKeyT = new List<string>();

                    // The first section is a banner with the row count, e.g. 50 rows give
                    // "===========50===========".
                    vKey.Add("===========" + vNum + "===========");
                    vKeyT.Add("===========" + vNum + "===========");

                    //胆码
                    string[] dm = classSorts(val, t, "dm");

                    // Sections without an emptiness check are appended even when classSorts
                    // returned null: concatenating null adds nothing, so such a section shows as
                    // just its label, e.g. "胆码:".
                    vKey.Add("胆码:" + dm[0]);
                    vKeyT.Add("胆码:" + dm[1]);

                    // Position sections run only when the first row has exactly three characters;
                    // the digit count is taken from that row alone.
                    if (bitNum.Equals("3"))
                    {
                        //百位
                        string[] dw_0 = classSorts(val, t, "dw_0");

                        vKey.Add("百位:" + dw_0[0]);
                        vKeyT.Add("百位:" + dw_0[1]);

                        //十位
                        string[] dw_1 = classSorts(val, t, "dw_1");

                        vKey.Add("十位:" + dw_1[0]);
                        vKeyT.Add("十位:" + dw_1[1]);

                        //个位
                        string[] dw_2 = classSorts(val, t, "dw_2");

                        vKey.Add("个位:" + dw_2[0]);
                        vKeyT.Add("个位:" + dw_2[1]);
                    }
                    //两码合
                    string[] lmhw = classSorts(val, t, "lmhw");

                    vKey.Add("两码合:" + lmhw[0]);
                    vKeyT.Add("两码合:" + lmhw[1]);

                    //两码积
                    string[] lmjw = classSorts(val, t, "lmjw");

                    vKey.Add("两码积:" + lmjw[0]);
                    vKeyT.Add("两码积:" + lmjw[1]);

                    //两码差(进位)
                    string[] rylmcj = classSorts(val, t, "rylmcj");

                    vKey.Add("两码差(进位):" + rylmcj[0]);
                    vKeyT.Add("两码差(进位):" + rylmcj[1]);

                    //两码差(不进位)
                    string[] rylmc = classSorts(val, t, "rylmc");

                    vKey.Add("两码差(不进位):" + rylmc[0]);
                    vKeyT.Add("两码差(不进位):" + rylmc[1]);

                    //两码合差(进位)
                    string[] rylmhcj = classSorts(val, t, "rylmhcj");

                    vKey.Add("两码合差(进位):" + rylmhcj[0]);
                    vKeyT.Add("两码合差(进位):" + rylmhcj[1]);

                    //两码合差(不进位)
                    string[] rylmhc = classSorts(val, t, "rylmhc");

                    vKey.Add("两码合差(不进位):" + rylmhc[0]);
                    vKeyT.Add("两码合差(不进位):" + rylmhc[1]);

                    //和尾
                    string[] hw = classSorts(val, t, "hw");

                    vKey.Add("和尾:" + hw[0]);
                    vKeyT.Add("和尾:" + hw[1]);

                    //跨度
                    string[] kd = classSorts(val, t, "kd");

                    vKey.Add("跨度:" + kd[0]);
                    vKeyT.Add("跨度:" + kd[1]);

                    //合跨合
                    string[] hkh = classSorts(val, t, "hkh");

                    vKey.Add("合跨合:" + hkh[0]);
                    vKeyT.Add("合跨合:" + hkh[1]);

                    //合跨差
                    string[] hkc = classSorts(val, t, "hkc");

                    vKey.Add("合跨差:" + hkc[0]);
                    vKeyT.Add("合跨差:" + hkc[1]);

                    if (bitNum.Equals("3"))
                    {
                        //百十合
                        string[] lmh_01 = classSorts(val, t, "lmh_01");

                        vKey.Add("百十合:" + lmh_01[0]);
                        vKeyT.Add("百十合:" + lmh_01[1]);

                        //百个合
                        string[] lmh_02 = classSorts(val, t, "lmh_02");

                        // Sections that classSorts computes only for a first row of three or more
                        // characters are dropped, label included, when they come back null or
                        // empty.
                        if (!string.IsNullOrEmpty(lmh_02[0]))
                        {
                            vKey.Add("百个合:" + lmh_02[0]);
                            vKeyT.Add("百个合:" + lmh_02[1]);
                        }

                        //十个合
                        string[] lmh_12 = classSorts(val, t, "lmh_12");

                        if (!string.IsNullOrEmpty(lmh_12[0]))
                        {
                            vKey.Add("十个合:" + lmh_12[0]);
                            vKeyT.Add("十个合:" + lmh_12[1]);
                        }
                        //百十差
                        string[] lmc_01 = classSorts(val, t, "lmc_01");

                        vKey.Add("百十差:" + lmc_01[0]);
                        vKeyT.Add("百十差:" + lmc_01[1]);

                        //百个差
                        string[] lmc_02 = classSorts(val, t, "lmc_02");

                        if (!string.IsNullOrEmpty(lmc_02[0]))
                        {
                            vKey.Add("百个差:" + lmc_02[0]);
                            vKeyT.Add("百个差:" + lmc_02[1]);
                        }
                        //十个差
                        string[] lmc_12 = classSorts(val, t, "lmc_12");

                        if (!string.IsNullOrEmpty(lmc_12[0]))
                        {
                            vKey.Add("十个差:" + lmc_12[0]);
                            vKeyT.Add("十个差:" + lmc_12[1]);
                        }
                        //百十积
                        string[] lmj_01 = classSorts(val, t, "lmj_01");

                        vKey.Add("百十积:" + lmj_01[0]);
                        vKeyT.Add("百十积:" + lmj_01[1]);

                        //百个积
                        string[] lmj_02 = classSorts(val, t, "lmj_02");

                        if (!string.IsNullOrEmpty(lmj_02[0]))
                        {
                            vKey.Add("百个积:" + lmj_02[0]);
                            vKeyT.Add("百个积:" + lmj_02[1]);
                        }
                        //十个积
                        string[] lmj_12 = classSorts(val, t, "lmj_12");

                        if (!string.IsNullOrEmpty(lmj_12[0]))
                        {
                            vKey.Add("十个积:" + lmj_12[0]);
                            vKeyT.Add("十个积:" + lmj_12[1]);
                        }
                        //两码
                        string[] rylm = classSorts(val, t, "rylm");

                        vKey.Add("两码:" + rylm[0]);
                        vKeyT.Add("两码:" + rylm[1]);
                    }

                    if (vKey.Count > 0 && vKeyT.Count > 0)
                    {
                        reVal[0] = string.Join("|", vKey);
                        reVal[1] = string.Join("|", vKeyT);
                    }
                }
            }

            return reVal;
        }

        //加术条件个数
        public string[] moreCountSorts(string[] val, string t)
        {
            // Same report as moreSorts, but the position and pair sections are always attempted,
            // with no check on the first row's length or emptiness, and the 个位 section is also
            // dropped when it comes back null or empty.
            filtertool common = new filtertool();

            string[] reVal = new string[2];

            //出现次数
            Dictionary<string, int> vRule = new Dictionary<string, int>();

            if (val.Length != 0)
            {
                //总行数
                string vNum = val.Length.ToString();

                List<string> vKey = new List<string>();
                List<string> vKeyT = new List<string>();

                vKey.Add("===========" + vNum + "===========");
                vKeyT.Add("===========" + vNum + "===========");

                //胆码
                string[] dm = classSorts(val, t, "dm");

                vKey.Add("胆码:" + dm[0]);
                vKeyT.Add("胆码:" + dm[1]);

                //百位
                string[] dw_0 = classSorts(val, t, "dw_0");

                vKey.Add("百位:" + dw_0[0]);
                vKeyT.Add("百位:" + dw_0[1]);
                //十位
                string[] dw_1 = classSorts(val, t, "dw_1");

                vKey.Add("十位:" + dw_1[0]);
                vKeyT.Add("十位:" + dw_1[1]);
                //个位
                string[] dw_2 = classSorts(val, t, "dw_2");

                if (!string.IsNullOrEmpty(dw_2[0]))
                {
                    vKey.Add("个位:" + dw_2[0]);
                    vKeyT.Add("个位:" + dw_2[1]);
                }

                //两码合
                string[] lmhw = classSorts(val, t, "lmhw");

                vKey.Add("两码合:" + lmhw[0]);
                vKeyT.Add("两码合:" + lmhw[1]);

                //两码积
                string[] lmjw = classSorts(val, t, "lmjw");

                vKey.Add("两码积:" + lmjw[0]);
                vKeyT.Add("两码积:" + lmjw[1]);

                //两码差(进位)
                string[] rylmcj = classSorts(val, t, "rylmcj");

                vKey.Add("两码差(进位):" + rylmcj[0]);
                vKeyT.Add("两码差(进位):" + rylmcj[1]);

                //两码差(不进位)
                string[] rylmc = classSorts(val, t, "rylmc");

                vKey.Add("两码差(不进位):" + rylmc[0]);
                vKeyT.Add("两码差(不进位):" + rylmc[1]);

                //两码合差(进位)
                string[] rylmhcj = classSorts(val, t, "rylmhcj");

                vKey.Add("两码合差(进位):" + rylmhcj[0]);
                vKeyT.Add("两码合差(进位):" + rylmhcj[1]);

                //两码合差(不进位)
                string[] rylmhc = classSorts(val, t, "rylmhc");

                vKey.Add("两码合差(不进位):" + rylmhc[0]);
                vKeyT.Add("两码合差(不进位):" + rylmhc[1]);

                //和尾
                string[] hw = classSorts(val, t, "hw");

                vKey.Add("和尾:" + hw[0]);
                vKeyT.Add("和尾:" + hw[1]);

                //跨度
                string[] kd = classSorts(val, t, "kd");

                vKey.Add("跨度:" + kd[0]);
                vKeyT.Add("跨度:" + kd[1]);

                //合跨合
                string[] hkh = classSorts(val, t, "hkh");

                vKey.Add("合跨合:" + hkh[0]);
                vKeyT.Add("合跨合:" + hkh[1]);

                //合跨差
                string[] hkc = classSorts(val, t, "hkc");

                vKey.Add("合跨差:" + hkc[0]);
                vKeyT.Add("合跨差:" + hkc[1]);

                //百十合
                string[] lmh_01 = classSorts(val, t, "lmh_01");

                vKey.Add("百十合:" + lmh_01[0]);
                vKeyT.Add("百十合:" + lmh_01[1]);

                //百个合
                string[] lmh_02 = classSorts(val, t, "lmh_02");

                if (!string.IsNullOrEmpty(lmh_02[0]))
                {
                    vKey.Add("百个合:" + lmh_02[0]);
                    vKeyT.Add("百个合:" + lmh_02[1]);
                }

                //十个合
                string[] lmh_12 = classSorts(val, t, "lmh_12");

                if (!string.IsNullOrEmpty(lmh_12[0]))
                {
                    vKey.Add("十个合:" + lmh_12[0]);
                    vKeyT.Add("十个合:" + lmh_12[1]);
                }
                //百十差
                string[] lmc_01 = classSorts(val, t, "lmc_01");

                vKey.Add("百十差:" + lmc_01[0]);
                vKeyT.Add("百十差:" + lmc_01[1]);

                //百个差
                string[] lmc_02 = classSorts(val, t, "lmc_02");

                if (!string.IsNullOrEmpty(lmc_02[0]))
                {
                    vKey.Add("百个差:" + lmc_02[0]);
                    vKeyT.Add("百个差:" + lmc_02[1]);
                }
                //十个差
                string[] lmc_12 = classSorts(val, t, "lmc_12");

                if (!string.IsNullOrEmpty(lmc_12[0]))
                {
                    vKey.Add("十个差:" + lmc_12[0]);
                    vKeyT.Add("十个差:" + lmc_12[1]);
                }
                //百十积
                string[] lmj_01 = classSorts(val, t, "lmj_01");

                vKey.Add("百十积:" + lmj_01[0]);
                vKeyT.Add("百十积:" + lmj_01[1]);

                //百个积
                string[] lmj_02 = classSorts(val, t, "lmj_02");

                if (!string.IsNullOrEmpty(lmj_02[0]))
                {
                    vKey.Add("百个积:" + lmj_02[0]);
                    vKeyT.Add("百个积:" + lmj_02[1]);
                }
                //十个积
                string[] lmj_12 = classSorts(val, t, "lmj_12");

                if (!string.IsNullOrEmpty(lmj_12[0]))
                {
                    vKey.Add("十个积:" + lmj_12[0]);
                    vKeyT.Add("十个积:" + lmj_12[1]);
                }
                //两码
                string[] rylm = classSorts(val, t, "rylm");

                vKey.Add("两码:" + rylm[0]);
                vKeyT.Add("两码:" + rylm[1]);

                if (vKey.Count > 0 && vKeyT.Count > 0)
                {
                    reVal[0] = string.Join("|", vKey);
                    reVal[1] = string.Join("|", vKeyT);
                }
            }
            return reVal;
        }

        //组转直
        public List<string[]> setZuToZ(string[] value)
        {
            // Returns every distinct ordering of value as separate arrays: ["1","2","3"] gives
            // 123, 132, 213, 231, 321, 312 in that order, and ["1","1","2"] yields six raw
            // permutations of which three survive (112, 121, 211). The swaps put value back in its
            // original order by the time the call returns.
            int len = value.Length;

            List<string[]> returnValue = new List<string[]>();
            permulation(value, 0, len, ref returnValue);

            return returnValue;
        }
        public static void permulation(string[] list, int start, int length, ref List<string[]> returnValue)
        {
            if (start == length)
            {
                // All positions are fixed, so a copy of the current arrangement is stored; the
                // copy matters because list keeps being rearranged afterwards.
                string[] b = new string[length];

                for (int i = 0; i < length; i++)
                {
                    b[i] = list[i];
                }

                // Each duplicate check scans all stored arrays, so the total cost grows roughly
                // with the square of the number of permutations.
                if (!isHave(b, returnValue))
                {
                    returnValue.Add(b);
                }
            }
            else
            {
                for (int i = start; i < length; i++)
                {
                    // Each element in turn is moved to position start, the rest are permuted, and
                    // the swap is undone so the next iteration starts from the same arrangement.
                    swap(list, start, i);
                    permulation(list, start + 1, length, ref returnValue);
                    swap(list, start, i);
                }
            }
        }
        public static Boolean isHave(string[] list, List<string[]> returnValue)
        {
            for (int j = 0; j < returnValue.Count; j++)//重复判断
            {
                // k reaches list.Length only after every element has matched. For a zero-length
                // list it never does, so an empty input is added once and setZuToZ returns one
                // empty array.
                int k = 0;
                for (int i = 0; i < list.Length; i++)
                {
                    if (returnValue[j][i] != list[i])
                    {
                        break;
                    }
                    else
                    {
                        k++;
                        if (k == list.Length)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }
        public static void swap(string[] list, int start, int i)
        {
            string temp;
            temp = list[start];
            list[start] = list[i];
            list[i] = temp;
        }
        
        //隐藏控件
        public void hideControls(Form form, string name)
        {
            filtercom common = new filtercom();

            // Only entitys.bits 4, and 5 for "result", triggers anything; with another digit
            // count, or a name not listed, no control is hidden.
            int bits = int.Parse(entitys.bits);

            if (name.Equals("dwfs_45"))
            {
                if (bits == 4)
                {
                    common.hideControls(form, "dw_0_fs_1_4");
                    common.hideControls(form, "dw_0_fs_2_4");
                }
            }
            if (name.Equals("dzfj_45"))
            {
                if (bits == 4)
                {
                    common.hideControls(form, "dz_0_0_4");
                    common.hideControls(form, "lmh_lmhw_dz_4");
                    common.hideControls(form, "lmc_lmc_dz_4");
                    common.hideControls(form, "lmc_lmcj_dz_4");
                    common.hideControls(form, "lmj_lmjw_dz_4");
                }
            }
            if (name.Equals("mchc_45"))
            {
                if (bits == 4)
                {
                    common.hideControls(form, "p_dw_1");
                }
            }

            if (name.Equals("result"))
            {
                if (bits == 4 || bits==5)
                {
                    common.hideControls(form, "groupBox4");
                }
            }
        }

        //功能函数
        public string[] getGroup(int n, string[] arr)
        {
            // Collects combinations of every size from 1 to n over arr, in arr order and without
            // repetition: n 2 over ["a","b","c"] gives a, b, c, ab, ac, bc. Returns null when n is
            // 0 or less, arr is empty or nothing is produced, and sizes larger than arr.Length add
            // nothing.
            string[] strArray = null;

            if (n > 0 && arr.Length > 0)
            {
                //初始重复球编号
                string[] ballArry = arr;
                int index = 1;
                int selecCount = 1;
                ArrayList arrayTemp = null;
                ArrayList aTemp = new ArrayList();

                for (int i = 1; i <= n; i++)
                {
                    // The recursion state is reset for each size, while aTemp collects the results
                    // of all sizes through ref.
                    ballArry = arr;
                    index = 1;
                    selecCount = 1;
                    arrayTemp = new ArrayList();
                    getGroupData(ballArry, index, selecCount, arrayTemp, i, ref aTemp);
                }

                if (aTemp.Count > 0)
                {
                    strArray = (string[])aTemp.ToArray(typeof(string));
                }
            }

            return strArray;
        }
        public void getGroupData(string[] ball, int allCount, int selecCount, ArrayList arrTemp, int bits, ref ArrayList aData)
        {
            //获取球总个数
            int ballCount = ball.Length;
            ArrayList aTemp = null;

            if (ballCount > 0)
            {
                for (int i = allCount; i <= ballCount; i++)
                {
                    // The slot is overwritten if the list already reaches it and appended
                    // otherwise; at the top level the first pass appends and later passes
                    // overwrite.
                    if (arrTemp.Count >= selecCount)
                    {
                        arrTemp[selecCount - 1] = ball[i - 1];
                    }
                    else
                    {
                        arrTemp.Add(ball[i - 1]);
                    }

                    if (selecCount < bits)
                    {
                        // Each deeper call gets its own copy of arrTemp, so choices made further
                        // down never disturb this level's list.
                        aTemp = new ArrayList(arrTemp);
                        getGroupData(ball, (i + 1), (selecCount + 1), aTemp, bits, ref aData);
                    }
                    else
                    {
                        aData.Add(string.Join("", arrTemp.ToArray()));
                    }
                }
            }
        }

        public string[] countMs(string arr1,string kjh)
        {
            // Returns four counts as strings: how many space-separated entries of arr1 have 0, 1,
            // 2 or 3 positions whose piece equals some piece of kjh, with pieces taken from
            // stringToList. Entries with four or more matching positions fall in no bucket, and an
            // empty arr1 or kjh gives all "0".
            string[] reArr = new string[4];

            filtercom common = new filtercom();

            int a0 = 0;
            int a1 = 0;
            int a2 = 0;
            int a3 = 0;
            int a = 0;
            List<int> intbe = new List<int>();
            if (arr1.Length > 0 && kjh.Length > 0)
            {
                List<string> kjhs = common.stringToList(kjh);
                string[] arr1s = arr1.Split(' ');
                for (int t = 0; t < arr1s.Length; t++)
                {
                    a = 0;
                    List<string> arr1e = common.stringToList(arr1s[t]);
                    intbe = new List<int>();
                    for (int y = 0; y < kjhs.Count; y++)
                    {
                        for (int i = 0; i < arr1e.Count(); i++)
                        {
                            if (kjhs[y].Equals(arr1e[i]))
                            {
                                // intbe holds positions, not values: a position matching several
                                // kjh pieces counts once, while a matching piece that repeats in
                                // the entry counts at each of its positions.
                                if (!intbe.Contains(i))
                                {
                                    intbe.Add(i);
                                }
                            }
                        }
                    }
                    a = intbe.Count();
                    if (a == 0)
                    {
                        a0++;
                    }
                    else if (a == 1)
                    {
                        a1 = a1 + 1;
                    }
                    else if (a == 2)
                    {
                        a2 = a2 + 1;
                    }
                    else if (a == 3)
                    {
                        a3 = a3 + 1;
                    }
                }
            }
            reArr[0] = a0.ToString();
            reArr[1] = a1.ToString();
            reArr[2] = a2.ToString();
            reArr[3] = a3.ToString();
            return reArr;
        }
        /// <summary>
        /// ------------------------------统计功能---------------------
        /// </summary>
        //清空添加的TabPages
        public void clearTabPages(TabControl tab)
        {
            // Pages are removed from last to first so a removal never shifts the index of a page
            // still to be visited.
            int childCount = tab.TabPages.Count;
            for (int i = childCount - 1; i >= 0; i--)
            {
                TabPage p = tab.TabPages[i];
                tab.TabPages.Remove(p);
            }
        }
        //统计号码值
        public void termSearch(Form form, string tabName, List<List<string>> scData, Dictionary<string, string> hm, Dictionary<string, string> hmRate, string m_num, string tj_h_num)
        {
            // Nothing happens when tabName is empty or scData has no levels; Find searches the
            // form's whole control tree, nested containers included.
            if (tabName != null && tabName != "" && scData != null && scData.Count > 0)
            {
                if (form.Controls.Find(tabName, true).Count() > 0)
                {
                    Control controlE = form.Controls.Find(tabName, true)[0];
                    TabControl tabS = controlE as TabControl;

                    int tabIndex = 0;

                    // Old pages are cleared before rebuilding, so page names stay unique: the
                    // summary page 搜索结果 gets TabIndex 0 and the scData levels follow from 1.
                    clearTabPages(tabS);
                    termSchHmTabControl(ref tabS, tabIndex, hm, hmRate);

                    tabIndex = tabIndex + 1;
                    scDataTabControl(ref tabS, tabIndex, scData, m_num, tj_h_num);
                }
            }
        }
        //搜索号码结果集
        public void scDataTabControl(ref TabControl tab, int tabIndex, List<List<string>> scData, string m_num, string tj_h_num)
        {
            // One page per inner list, named and titled 第1级, 第2级 and so on in list order;
            // judegShowTabPage later finds the first level by the exact name 第1级.
            if (scData != null && scData.Count > 0)
            {
                TabPage trueLine = null;
                DataGridView trueDGView = null;

                int xuhao = 1;
                foreach (List<string> t in scData)
                {
                    trueLine = new TabPage();
                    trueDGView = new DataGridView();

                    trueDGView = scDataDataGV(t, m_num, tj_h_num);

                    //全体条件
                    trueLine.Name = "第" + xuhao.ToString() + "级";
                    trueLine.Text = "第" + xuhao.ToString() + "级";
                    trueLine.TabIndex = tabIndex;
                    trueLine.Controls.Add(trueDGView);

                    tab.Controls.Add(trueLine);

                    tabIndex++;
                    xuhao++;
                }
            }
        }
        //搜索号码
        public void termSchHmTabControl(ref TabControl tab, int tabIndex, Dictionary<string, string> hm, Dictionary<string, string> hmRate)
        {
            TabPage trueLine = new TabPage();
            DataGridView trueDGView = new DataGridView();

            trueDGView = termSchHmDataGV(hm, hmRate);

            //全体条件
            trueLine.Name = "搜索结果";
            trueLine.Text = "搜索结果";
            trueLine.TabIndex = tabIndex;
            trueLine.Controls.Add(trueDGView);

            tab.Controls.Add(trueLine);
        }
        //搜索号码GV
        public DataGridView termSchHmDataGV(Dictionary<string, string> hm, Dictionary<string, string> hmRate)
        {
            // One row per key of hm in its enumeration order, numbered from 1, with the selection
            // cell set to the string "True". hmRate must contain every key of hm, or the lookup
            // throws KeyNotFoundException; a null or empty hm returns a grid with no columns.
            DataGridView DataGv = new DataGridView();

            if (hm != null && hm.Count > 0)
            {
                string[] columnsName = scDataColumns("scjg");
                dataGvAddColumn(ref DataGv, columnsName);

                int xh = 1;
                int num = 0;
                foreach (string s in hm.Keys)
                {
                    DataGv.Rows.Add(1);

                    DataGv["选", num].Value = "True";
                    DataGv["序号", num].Value = xh.ToString();
                    DataGv["公式号", num].Value = s;
                    DataGv["准确率", num].Value = hmRate[s];
                    DataGv["预测内容", num].Value = hm[s];

                    xh++;
                    num++;
                }
            }
            return DataGv;
        }
        //搜索号码数据
        public DataGridView scDataDataGV(List<string> cData, string m_num, string tj_h_num)
        {
            DataGridView DataGv = new DataGridView();

            if (cData != null && cData.Count > 0)
            {
                // m_num and tj_h_num are "start-end" ranges, 1-based and inclusive: "2-4" gives
                // Substring(1, 3), the second to fourth characters of each result. A value without
                // '-' throws IndexOutOfRangeException, and a result shorter than the range end
                // throws ArgumentOutOfRangeException.
                string[] m_num_Arry = m_num.Split('-');
                int m_num_len = int.Parse(m_num_Arry[1]) - int.Parse(m_num_Arry[0]) + 1;

                string[] tj_h_Arry = tj_h_num.Split('-');
                int tj_h_len = int.Parse(tj_h_Arry[1]) - int.Parse(tj_h_Arry[0]) + 1;

                string[] columnsName = scDataColumns("tqjb");
                dataGvAddColumn(ref DataGv, columnsName);

                int xh = 1;
                int num = 0;
                foreach (string s in cData)
                {
                    DataGv.Rows.Add(1);

                    DataGv["选", num].Value = "True";
                    DataGv["序号", num].Value = xh.ToString();
                    DataGv["排序结果", num].Value = s;
                    DataGv["提取", num].Value = s.Substring(int.Parse(m_num_Arry[0]) - 1, m_num_len);
                    DataGv["提取1", num].Value = s.Substring(int.Parse(tj_h_Arry[0]) - 1, tj_h_len);

                    xh++;
                    num++;
                }
            }

            return DataGv;
        }
        //gridview列
        public string[] scDataColumns(string t)
        {
            // Only "scjg" picks the search-result layout, and any other t gets the level layout.
            // Both have five columns with 选 first, which dataGvAddColumn turns into a checkbox
            // column; termSelectGetData reads columns 3 and 4 by position.
            string[] columns = new string[5];

            if (t.Equals("scjg"))
            {
                columns[0] = "选";
                columns[1] = "序号";
                columns[2] = "公式号";
                columns[3] = "准确率";
                columns[4] = "预测内容";
            }
            else
            {
                columns[0] = "选";
                columns[1] = "序号";
                columns[2] = "排序结果";
                columns[3] = "提取";
                columns[4] = "提取1";
            }

            return columns;
        }
        //搜索号码数据列头
        public void dataGvAddColumn(ref DataGridView DataGv, string[] columns)
        {
            if (DataGv != null)
            {
                foreach (string col in columns)
                {
                    // Any column name containing 选 becomes a checkbox column and the rest become
                    // text columns, each using the name as its Name, DataPropertyName and header.
                    if (col.Contains("选"))
                    {
                        DataGridViewCheckBoxColumn check = new DataGridViewCheckBoxColumn();
                        check.Name = col;
                        check.DataPropertyName = col;
                        check.HeaderText = col;

                        DataGv.Columns.Add(check);
                    }
                    else
                    {
                        DataGridViewTextBoxColumn textcolumnb = new DataGridViewTextBoxColumn();
                        textcolumnb.Name = col;
                        textcolumnb.DataPropertyName = col;
                        textcolumnb.HeaderText = col;

                        DataGv.Columns.Add(textcolumnb);
                    }
                }

                DataGv.AllowUserToAddRows = false;
                DataGv.AllowUserToDeleteRows = false;

                DataGv.RowHeadersVisible = false;
                // The size is fixed; the five widths set below add up to 325.
                DataGv.Width = 332;
                DataGv.Height = 364;
                DataGv.BackgroundColor = ColorTranslator.FromHtml("#FFFFFF");

                // Widths are set by position only for a five-column layout, and any other count
                // keeps the default widths.
                if (columns.Length == 5)
                {
                    DataGv.Columns[0].Width = 40;
                    DataGv.Columns[1].Width = 53;
                    DataGv.Columns[2].Width = 80;
                    DataGv.Columns[3].Width = 68;
                    DataGv.Columns[4].Width = 84;
                }
            }
        }

        /// <summary>
        /// 加载条件
        /// </summary>
        public void selLoadNum(Form forms)
        {
            filtercom common = new filtercom();

            //加载域
            setHmDomainUpDown(forms, "qishu", 1, 2000, 0);
            // Each spinner is filled through the (start, count, default) overload: qishu offers 1
            // to 2000 and the others 1 to 100 or 1 to 10; mz_q_num and mz_h_num pass 99 as the
            // default argument and the rest 0.
            setHmDomainUpDown(forms, "mz_q_num", 1, 100, 99);

            setHmDomainUpDown(forms, "mz_h_num", 1, 100, 99);

            setHmDomainUpDown(forms, "gs_num", 1, 100, 0);
            setHmDomainUpDown(forms, "j_num", 1, 10, 0);
            setHmDomainUpDown(forms, "m_num", 1, 10, 0);
            setHmDomainUpDown(forms, "m_num2", 1, 10, 0);
            setHmDomainUpDown(forms, "m_num3", 1, 10, 0);
            setHmDomainUpDown(forms, "tj_q_num", 1, 100, 0);
            setHmDomainUpDown(forms, "tj_h_num", 1, 100, 0);
            setHmDomainUpDown(forms, "tj_hq_num", 1, 10, 0);
            setHmDomainUpDown(forms, "tj_hh_num", 1, 10, 0);

            setHmDomainUpDown(forms, "rc_1", 1, 100, 0);
            setHmDomainUpDown(forms, "rc_2", 1, 100, 0);
            setHmDomainUpDown(forms, "zsrc_1", 1, 100, 0);
            setHmDomainUpDown(forms, "zsrc_2", 1, 100, 0);
            setHmDomainUpDown(forms, "zlrc_1", 1, 100, 0);
            setHmDomainUpDown(forms, "zlrc_2", 1, 100, 0);

            //设置号码排序下拉框值
            fzOutNumComboxInfo_up(forms, "out_1");
            fzOutNumComboxInfo_up(forms, "out_2");

            List<KeyValuePair<string, string>> setFilter = new List<KeyValuePair<string, string>>();

            // These three texts are the ones termSelectGetData and judegShowTabPage compare
            // against: 预测内容 reads the search-result page, and the other two read the first level
            // page.
            setFilter.Add(new KeyValuePair<string, string>("预测内容", "预测内容"));
            setFilter.Add(new KeyValuePair<string, string>("提取结果", "提取结果"));
            setFilter.Add(new KeyValuePair<string, string>("提取结果1", "提取结果1"));

            common.loadComboxInfo(forms, "selet_text", setFilter);
            common.setFormControlsVal(forms, "selet_text", "0");
        }

        //条件搜索
        public void selDoSearch(Form form, string type)
        {
            filtercom common = new filtercom();
        }

        //条件加术
        public void selDoSearchMore(Form form, string type)
        {
            filtercom common = new filtercom();
        }

        public List<string> getHmData(string type)
        {
            // Builds the fixed two-item list "2", "4".
            List<string> val = new List<string>();

            val.Add("2");
            val.Add("4");

            return val;
        }


        public void tabpageSelAllAnti(Form form, string tabName, string sType)
        {
            // Acts only on grids placed directly on the currently selected page of the named
            // TabControl, and only on the first cell of each row, the 选 column. sType "1" sets
            // every row to "True", and any other value inverts each row.
            if (form.Controls.Find(tabName, true).Count() > 0)
            {
                Control controlE = form.Controls.Find(tabName, true)[0];
                TabControl tabS = controlE as TabControl;

                TabPage tpage = tabS.SelectedTab;

                foreach (Control controlA in tpage.Controls)
                {
                    if (controlA is DataGridView)
                    {
                        DataGridView DataGv = controlA as DataGridView;
                        int len = DataGv.Rows.Count;

                        for (int a = 0; a < len; a++)
                        {
                            if (sType.Equals("1"))
                            {
                                DataGv.Rows[a].Cells[0].Value = "True";
                            }
                            else
                            {
                                // Values are compared through ToString, so a cell holding the
                                // string "True" or the boolean true, whose ToString is also
                                // "True", counts as checked; a null cell value throws
                                // NullReferenceException.
                                if (DataGv.Rows[a].Cells[0].Value.ToString().Equals("True"))
                                {
                                    DataGv.Rows[a].Cells[0].Value = "False";
                                }
                                else
                                {
                                    DataGv.Rows[a].Cells[0].Value = "True";
                                }
                            }
                        }
                    }
                }
            }

        }

        public void termSelectRun(Form form, string conName, string tjName, string pType, string glName)
        {
            // pType "copy" sends the selected column to the clipboard; any other value adds it as
            // filter rows to the grid glName.
            if (pType.Equals("copy"))
            {
                termSelectCopy(form, conName, tjName);
            }
            else
            {
                termAddFilter(form, conName, tjName, glName);
            }
        }

        public void termAddFilter(Form form, string conName, string tjName, string glName)
        {
            List<string> hmArry = termSelectGetData(form, conName, tjName);

            if (hmArry.Count > 0)
            {
                filtercom common = new filtercom();

                Dictionary<string, string> filData = null;
                // The ordering choice from out_2 is read once and attached as "outs" to every row
                // only when it is non-empty.
                string setOut = common.getFormControlsVal(form, "out_2");

                int xuhao = 1;
                foreach (string row in hmArry)
                {
                    filData = new Dictionary<string, string>();

                    // Rows are numbered from 1 in grid order, each with rc "True", and handed one
                    // at a time to addDataGridViewOne.
                    filData.Add("xuhao", xuhao.ToString());
                    filData.Add("term", row);
                    filData.Add("rc", "True");
                    if (setOut != "")
                    {
                        filData.Add("outs", setOut);
                    }

                    common.addDataGridViewOne(form, filData, glName);

                    xuhao += 1;
                }
            }
        }

        public void termSelectCopy(Form form, string conName, string tjName)
        {
            List<string> hmArry = termSelectGetData(form, conName, tjName);

            if (hmArry.Count > 0)
            {
                // Values are joined with CRLF, one per line; the clipboard is left alone when no
                // value was found.
                string sCopy = string.Join("\r\n", hmArry.ToArray());
                Clipboard.SetDataObject(sCopy);
            }
        }

        public List<string> termSelectGetData(Form form, string conName, string tjName)
        {
            List<string> hmArry = new List<string>();

            filtercom common = new filtercom();
            // The chosen text from tjName decides both which page is read and which column.
            string selCondition = common.getFormControlsVal(form, tjName);

            // Find(...)[0] throws IndexOutOfRangeException if no control named conName exists; a
            // TabControl with no pages returns an empty list.
            Control controlE = form.Controls.Find(conName, true)[0];
            TabControl tabS = controlE as TabControl;

            if (tabS.TabCount == 0)
            {
                return hmArry;
            }

            //show页面
            judegShowTabPage(form, conName, selCondition);

            // Column 4 is 预测内容 on the result page and 提取1 on a level page, and column 3 is 提取. So
            // 预测内容 reads predictions from 搜索结果, 提取结果 reads 提取 from 第1级, and 提取结果1 reads 提取1 from
            // 第1级.
            int l = 4;
            if (selCondition.Equals("提取结果"))
            {
                l = 3;
            }

            TabPage tpage = tabS.SelectedTab;

            foreach (Control controlA in tpage.Controls)
            {
                if (controlA is DataGridView)
                {
                    DataGridView DataGv = controlA as DataGridView;
                    int len = DataGv.Rows.Count;

                    for (int a = 0; a < len; a++)
                    {
                        // Every row is read whatever its 选 checkbox shows, and a null cell value
                        // throws.
                        hmArry.Add(DataGv.Rows[a].Cells[l].Value.ToString());
                    }
                }
            }

            return hmArry;
        }

        public void judegShowTabPage(Form form, string conName, string tcTerm)
        {
            // Selects a page found by name anywhere in the form: 预测内容 switches to 搜索结果 and any
            // other text to 第1级. The page must exist, or Find(...)[0] throws; termSearch creates
            // both.
            Control controlE = form.Controls.Find(conName, true)[0];
            TabControl tabS = controlE as TabControl;

            if (tcTerm.Equals("预测内容"))
            {
                Control controlZ = form.Controls.Find("搜索结果", true)[0];
                TabPage tpage = controlZ as TabPage;

                tabS.SelectedTab = tpage;
            }
            else
            {
                Control controlZ = form.Controls.Find("第1级", true)[0];
                TabPage tpage = controlZ as TabPage;

                tabS.SelectedTab = tpage;
            }
        }

        public void copyDataGridViewData(Form form, string names,int num, string fg)
        {
            filtercom common = new filtercom();

            // Joins the values filtercom returns for column num with fg; an empty result shows a
            // message box and leaves the clipboard alone.
            List<string> cpArry = common.copyDataGridViewData(form, names,num);
            if (cpArry.Count > 0)
            {
                Clipboard.SetDataObject(string.Join(fg, cpArry.ToArray()));
            }
            else
            {
                MessageBox.Show("没有要复制的内容");
            }
        }

        //根据分隔符获取数组
        public string[] stringFgArray(string val, char v)
        {
            // Splits val on v, drops empty pieces and strips any trailing '\r' and '\n' characters
            // from each, e.g. "12\r\n34\r\n" on '\n' gives ["12", "34"]. A piece holding only "\r"
            // passes the emptiness check and comes back as "". An empty val returns null, not an
            // empty array.
            string[] tzArry = null;

            if (val.Length > 0)
            {
                List<string> cpArry = new List<string>();

                string[] cArry = val.Split(v);

                foreach (string s in cArry)
                {
                    if (s != null && s!="")
                    {
                        cpArry.Add(s.TrimEnd("\r\n".ToCharArray()));
                    }
                }

                tzArry = cpArry.ToArray();
            }
            return tzArry;
        }
    }
}
