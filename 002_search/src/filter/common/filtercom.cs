/*
 * Reads WinForms controls into string dictionaries and stores them as JSON in one key/value
 * settings file at entitys.rootUrl + "/config/" + entitys.filterText, then later writes those
 * values back into controls it finds by name. Saving runs from obtainFilterData or obtainToolData
 * through obtainSaveData and saveFilterData. Loading runs from readFilterData through
 * loadFilterData and dealWithLoadData into setFormControlsVal and the typed fuzhi helpers.
 * getsFilterDala gathers every saved condition with hqFilterData and hqTermInfo, posts them over
 * HTTP, narrows the returned lists with the saved tool data, fills the result controls and writes
 * the counts back to the file. Almost every step finds controls with Controls.Find on naming
 * patterns such as "p_<type>_<index>", "gv_<area>" and "<area>_rc_1", so the names in the designer
 * and in these strings must match. No state is kept between calls: each method re-reads the
 * settings file or the entitys theme table when it needs them.
 */
using Newtonsoft.Json;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace filter.common
{
    /// <summary>
    /// The class has no fields, so all instances behave the same, and panel_Paint relies on this
    /// when it creates a throwaway instance on each paint. Nested data is stored as JSON text
    /// inside string values. For example, a form key maps to a JSON object whose "condition" entry
    /// is itself a JSON array encoded as a string, so it must be parsed twice.
    /// </summary>
    class filtercom
    {


        /// <summary>
        /// 设置背景图片
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public void siteBackgroundImage(Form form, String type, String names)
        {
            // Theme colours come from entitys.setBackInfo. A null or empty type falls back to
            // entitys.blackStr, so callers can pass "" to get the default theme.
            entitys st = new entitys();
            if (type == null || type.Length == 0)
            {
                type = st.blackStr;
            }
            Hashtable outData = new Hashtable();
            // setBackInfo returns a table keyed by theme name whose entries are tables of HTML
            // colour strings for ColorTranslator.FromHtml. The type must be one of its keys;
            // otherwise valData is null and the first colour lookup throws a
            // NullReferenceException.
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];
            form.BackColor = ColorTranslator.FromHtml((string)valData["BackColor"]);
            // Only the form's direct children are walked here. Panels and GroupBoxes are entered
            // one level deep and nothing below that is visited.
            foreach (Control con in form.Controls)
            {
                // Labels match this first, empty branch, so they keep their designer colours and
                // never reach the later type tests.
                if (con is Label)
                {
                }
                else if (con is Button)
                {
                    ((Button)con).BackColor = ColorTranslator.FromHtml((string)valData["Button"]);
                }
                else if (con is RadioButton)
                {
                    // RadioButtons and CheckBoxes at form level are skipped, so they keep their
                    // own colours.
                    continue;
                }
                else if (con is CheckBox)
                {
                    continue;
                }
                else if (con is Panel)
                {
                    // Top-level panels get the name-dependent background, child colours and border
                    // painter from dealWithPanelColor, using the same theme type.
                    dealWithPanelColor((Panel)con, type);
                }
                else if (con is GroupBox)
                {
                    // Inside a GroupBox only Panels and Buttons are restyled; Labels, CheckBoxes
                    // and anything nested deeper stay as designed.
                    foreach (Control itemCon in con.Controls)
                    {
                        if (itemCon is Panel)
                        {
                            dealWithPanelColor((Panel)itemCon, type);
                        }
                        else if (itemCon is Button)
                        {
                            ((Button)itemCon).BackColor = ColorTranslator.FromHtml((string)valData["Button"]);
                        }

                    }
                }
            }

            // This runs last and always uses entitys.blackStr whatever type was passed. It
            // recolours the labels and sub-panels inside panel_tzurl, while dealWithPanelColor
            // above only set that panel's own background.
            dealWithDhColor(form);

        }

        /// <summary>
        /// 处理选中状态的
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public void dealWithMrSelColor(Form form, String names)
        {
            // type starts empty, so the check below always selects entitys.blackStr. names is the
            // Panel to highlight, searched for at any depth of nesting.
            String type = "";
            entitys st = new entitys();
            if (type == null || type.Length == 0)
            {
                type = st.blackStr;
            }
            Hashtable outData = new Hashtable();
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];
            // When no control has that name nothing changes. The first match must be a Panel,
            // otherwise the cast throws.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tempCon1 = form.Controls.Find(names, true)[0];
                ((System.Windows.Forms.Panel)tempCon1).BackColor = ColorTranslator.FromHtml((string)valData["selectVal"]);
                // Only direct Label children are restyled. They take the selected background too
                // so they blend into the highlighted panel instead of keeping their old back
                // colour.
                foreach (Control conitem in ((Panel)tempCon1).Controls)
                {
                    if (conitem is Label)
                    {
                        ((Label)conitem).ForeColor = ColorTranslator.FromHtml((string)valData["Label"]);
                        ((Label)conitem).BackColor = ColorTranslator.FromHtml((string)valData["selectVal"]);

                    }
                }
            }
        }

        /// <summary>
        /// 处理选中状态的
        /// </summary>
        /// <param name="form"></param>
        /// <param name="panel"></param>
        public void dealWithSelColor(Form form,Panel panel)
        {
            // A null panel returns before any colour changes, so callers can pass the result of a
            // failed lookup.
            if (panel == null) {
                return;
            }
            // As in dealWithMrSelColor, the empty type always resolves to entitys.blackStr.
            String type = "";
            entitys st = new entitys();
            if (type == null || type.Length == 0)
            {
                type = st.blackStr;
            }
            Hashtable outData = new Hashtable();
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];

            // The order matters. dealWithDhColor first resets every sub-panel inside panel_tzurl
            // to the normal colour, and only then does this panel get selectVal. If the panel sits
            // inside panel_tzurl, the previously highlighted one returns to normal and only the
            // new one stays highlighted; in the reverse order the reset would wipe out the new
            // highlight.
            dealWithDhColor(form);
            panel.BackColor = ColorTranslator.FromHtml((string)valData["selectVal"]);

            // Direct Label children take the selected background and the "Label" foreground so
            // their text stays readable on it.
            foreach (Control conitem in panel.Controls)
            {
                if (conitem is Label)
                {
                    ((Label)conitem).ForeColor = ColorTranslator.FromHtml((string)valData["Label"]);
                    ((Label)conitem).BackColor = ColorTranslator.FromHtml((string)valData["selectVal"]);
                }
            }
        }

        /// <summary>
        /// Restyles the navigation container panel_tzurl with the default theme. Its labels get
        /// font_s text on the panel_tzurl background, and its sub-panels get that background, a
        /// border painter and restyled labels. dealWithSelColor calls it on each selection, so it
        /// also acts as the "clear highlight" step.
        /// </summary>
        public void dealWithDhColor(Form form) {

        
            entitys st = new entitys();

            String type = st.blackStr;

            Hashtable outData = new Hashtable();
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];


            // When the form has no panel_tzurl at any depth, the method returns without changes.
            if (form.Controls.Find("panel_tzurl", true).Count() > 0)
            {
                Control tzPanel = form.Controls.Find("panel_tzurl", true)[0];

                // The panel_Paint handler is removed and then added again for each sub-panel.
                // Because this method runs on every selection change, that keeps repeated calls
                // from stacking extra handlers that would each redraw the border.
                foreach (Control conitem in ((Panel)tzPanel).Controls)
                {
                    if (conitem is Label)
                    {
                        ((Label)conitem).ForeColor = ColorTranslator.FromHtml((string)valData["font_s"]);
                        ((Label)conitem).BackColor = ColorTranslator.FromHtml((string)valData["panel_tzurl"]);
                    }
                    else if (conitem is Panel)
                    {
                        ((Panel)conitem).BackColor = ColorTranslator.FromHtml((string)valData["panel_tzurl"]);
                        ((Panel)conitem).Paint -= new System.Windows.Forms.PaintEventHandler(panel_Paint);
                        ((Panel)conitem).Paint += new System.Windows.Forms.PaintEventHandler(panel_Paint);
                        // Each child of a sub-panel is cast straight to Label, so sub-panels
                        // inside panel_tzurl must hold only Labels; any other control type throws
                        // InvalidCastException here.
                        foreach (Control temp in conitem.Controls) {
                             
                                ((Label)temp).ForeColor = ColorTranslator.FromHtml((string)valData["font_s"]);
                                ((Label)temp).BackColor = ColorTranslator.FromHtml((string)valData["panel_tzurl"]);
                           
                        
                        }

                    
                    }
                }
            }    
        }

        /// <summary>
        /// 设置样式
        /// </summary>
        /// <param name="panel"></param>
        public void dealWithPanelColor(Panel panel, String type)
        {
            // Looks up the colour table for the given type. The type must be a key of
            // setBackInfo's table, and siteBackgroundImage guarantees that by replacing an empty
            // type with entitys.blackStr first.
            entitys st = new entitys();
            Hashtable outData = new Hashtable();
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];

            // The background depends on the panel name: panel_tzurl takes BackColor, pr_t_rc takes
            // panel_t_rc, and every other panel takes chd_panel_bk.
            if (panel.Name.Equals("panel_tzurl"))
            {
                panel.BackColor = ColorTranslator.FromHtml((string)valData["BackColor"]);
            }
            else if (panel.Name.Equals("pr_t_rc"))
            {
                panel.BackColor = ColorTranslator.FromHtml((string)valData["panel_t_rc"]);
            }
            else
            {
                panel.BackColor = ColorTranslator.FromHtml((string)valData["chd_panel_bk"]);
            }

            // Only direct children are visited. Labels are recoloured only inside pr_t_rc, and the
            // RadioButton branch leaves everything as it is.
            foreach (Control con in panel.Controls)
            {
                if (con is Label)
                {
                    if (panel.Name.Equals("panel_tzurl"))
                    {
                    }
                    else if (panel.Name.Equals("pr_t_rc"))
                    {
                        ((Label)con).ForeColor = ColorTranslator.FromHtml((string)valData["panel_t_rc_font"]);
                    }
                    else
                    {
                    }

                }
                else if (con is RadioButton)
                {
                    if (panel.Name.Equals("pr_t_rc"))
                    {
                    }
                    else
                    {
                    }
                }
                else if (con is CheckBox)
                {
                    // This styling pass also changes state. Any CheckBox whose name contains the
                    // letter "r" anywhere, such as "dw_1_r", is switched on each time the panel is
                    // styled, whatever value loading gave it before.
                    if (((CheckBox)con).Name.Contains("r"))
                    {
                        ((CheckBox)con).Checked = true;
                    }
                }
                else if (con is Button)
                {
                    ((Button)con).BackColor = ColorTranslator.FromHtml((string)valData["Button"]);
                }

            }

            // Panels other than panel_tzurl get the border painter. It is added without removing
            // it first, so call this once per panel; each extra call adds one more handler.
            if (!panel.Name.Equals("panel_tzurl"))
            {
                panel.Paint += new System.Windows.Forms.PaintEventHandler(panel_Paint);
            }

        }

        /// <summary>
        /// A static handler, so the -= in dealWithDhColor can match and remove it, since delegates
        /// to the same static method compare equal. It makes a new filtercom per paint because the
        /// class holds no state.
        /// </summary>
        static void panel_Paint(object sender, PaintEventArgs e)
        {
            filtercom fc = new filtercom();
            fc.panelFrameColor((Panel)sender, e);
        }

        /// <summary>
        /// Draws a 1-pixel solid border on all four sides of the panel's client area in the default
        /// theme's panel_frame colour. It runs on every Paint event, so the border comes back after
        /// each redraw.
        /// </summary>
        public void panelFrameColor(Panel panel, PaintEventArgs e)
        {

            entitys st = new entitys();
            String type = st.blackStr;

            Hashtable outData = new Hashtable();
            outData = st.setBackInfo();
            Hashtable valData = (Hashtable)outData[type];
            ControlPaint.DrawBorder(e.Graphics, panel.ClientRectangle, ColorTranslator.FromHtml((string)valData["panel_frame"]), 1, ButtonBorderStyle.Solid,
                ColorTranslator.FromHtml((string)valData["panel_frame"]), 1, ButtonBorderStyle.Solid,
                ColorTranslator.FromHtml((string)valData["panel_frame"]), 1, ButtonBorderStyle.Solid,
                ColorTranslator.FromHtml((string)valData["panel_frame"]), 1, ButtonBorderStyle.Solid);

        }

        /// <summary>
        /// Restores one form's saved state from the settings key name. The tool forms jihetool,
        /// sortstool and result store a flat dictionary. Every other form stores the record written
        /// by obtainFilterData: area, rctype, rongcuo, and condition as a JSON array of term
        /// dictionaries.
        /// </summary>
        public void loadFilterData(Form form, String name)
        {
            String dataInfo = readFilterData(name);
            // filterNums is read before anything else and copied into the form's filterNums
            // control at the end. Forms without that control are left unchanged.
            String dataNum = readFilterData("filterNums");
            Dictionary<String, String> dic = new Dictionary<string, string>();
            // An empty string means nothing is saved under that key, and in that case the form
            // keeps its current values.
            if (dataInfo.Length > 0)
            {
                dic = jsonToList(dataInfo);
                if (name.Equals("jihetool") || name.Equals("sortstool") || name.Equals("result"))
                {
                    dealWithLoadData(form, dic, name);
                }
                else
                {
                    // For condition forms the record must contain condition, rongcuo and rctype,
                    // or the dictionary indexer throws. obtainFilterData always writes all four
                    // together, so records it produced satisfy this.
                    String str = dic["condition"];
                    List<Dictionary<String, String>> jsonList = jsonToListd(str);

                    // Terms are applied in saved order; each one selects its own controls through
                    // the names rebuilt in dealWithLoadData.
                    for (int i = 0; i < jsonList.Count; i++)
                    {
                        Dictionary<String, String> dic1 = jsonList[i];

                        dealWithLoadData(form, dic1, name);
                    }
                    // 容错部分
                    fuzhiRc(form, dic["rongcuo"], dic["rctype"]);

                }
                // This runs only when data was found, so a form with no saved entry keeps whatever
                // filterNums it shows.
                setFormControlsVal(form, "filterNums", dataNum);
            }

        }
        /// <summary>
        /// 加载条件
        /// </summary>
        /// <param name="form"></param>
        public void loadFilterRcDGData(Form form)
        {
            // Restores the settings shared by the whole filter: type, zs_rc and zl_rc (each stored
            // as "a_b"), is_bun and zszlfk. Any parse or lookup failure is shown in a message box,
            // and the steps after the failing one are skipped.
            try
            {
                String rszs = readFilterData("zs_rc");
                // Splitting "" gives one empty element, which the checks below treat as nothing
                // saved. "3_5" gives ["3","5"].
                String[] rszsArr = rszs.Split('_');
                String rszl = readFilterData("zl_rc");
                String[] rszlArr = rszl.Split('_');
                String type = readFilterData("type");
                String is_bun = readFilterData("is_bun");
                String zszlfk = readFilterData("zszlfk");
                // Any type other than "G", including an empty one when nothing was saved, selects
                // is_d.
                if (type.Equals("G"))
                {
                    fuzhiRadioButton(form, "is_g");
                }
                else
                {
                    fuzhiRadioButton(form, "is_d");
                }
                if (rszsArr.Length != 0 && !rszsArr[0].Equals(""))
                {
                    // These combos hold 0 to 100 with value equal to position (creatComboxData),
                    // so the stored number is used directly as SelectedIndex. For example, "3_5"
                    // selects 3 in zs_rc_1 and 5 in zs_rc_2; a value with no "_" makes index [1]
                    // throw.
                    fuzhiComboBox(form, "zs_rc_1", int.Parse(rszsArr[0]));
                    fuzhiComboBox(form, "zs_rc_2", int.Parse(rszsArr[1]));
                }
                if (rszlArr.Length != 0 && !rszlArr[0].Equals(""))
                {
                    fuzhiComboBox(form, "zl_rc_1", int.Parse(rszlArr[0]));
                    fuzhiComboBox(form, "zl_rc_2", int.Parse(rszlArr[1]));
                }

                // Empty strings are skipped so that a missing key does not uncheck a box;
                // setFormControlsVal checks the box only for "1".
                if (is_bun.Length > 0)
                {
                    setFormControlsVal(form, "is_bun", is_bun);
                }

                if (zszlfk.Length > 0)
                {
                    setFormControlsVal(form, "zszlfk", zszlfk);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }  

        }

        /// <summary>
        /// Sends one saved record to the right restore step. Records with a "condition" key are
        /// grouped data-grid areas written by dealWithDataGv. Records without one are tool
        /// dictionaries or single panel terms written by dealWithPanel or dealWithShapePanel.
        /// </summary>
        public void dealWithLoadData(Form forms, Dictionary<String, String> val, String name)
        {
            if (val.ContainsKey("condition") == false)
            {

                if (name.Equals("jihetool"))
                {
                    if (val.ContainsKey("val"))
                    {
                        // The jihetool value is space-separated and is shown 21 items per line by
                        // filterData.
                        filterData(forms, "setData", val["val"].Split(' '), 21);
                    }
                    if (val.ContainsKey("num"))
                    {
                        setFormControlsVal(forms, "setData_num", val["num"]);
                    }
                }
                else if (name.Equals("sortstool"))
                {
                    // sortstool's value goes into a ListBox, which setFormControlsVal splits on
                    // spaces into its DataSource.
                    setFormControlsVal(forms, "listBox_data", val["val"]);
                }
                else if (name.Equals("result"))
                {
                    setFormControlsVal(forms, "djdata", val["djdata"]);
                }
                else
                {

                    // A single term is restored through control names rebuilt from its fields. For
                    // example, termtype "hz" with chdterm "0" gives TextBox "hz_0"; setkill "1"
                    // gives radio "hz_0_s" and any other value "hz_0_d"; isrc "1" gives CheckBox
                    // "hz_0_r", and otherwise "" is returned, which setFormControlsVal ignores.
                    String value = dealWithFilterTerm(name, val["val"]);
                    String textName = dealWithFilterTermName(val);
                    String setKillName = dealWithFilterTermSetKill(val["setkill"], textName);
                    String rcName = dealWithFilterTermIsrc(val["isrc"], textName);
                    if (name.Equals("basis") || name.Equals("hezhi"))
                    {
                        // The radio step passes value only because setFormControlsVal needs a
                        // string; for a RadioButton it ignores the value and just checks it.
                        setFormControlsVal(forms, textName, value);

                        setFormControlsVal(forms, setKillName, value);
                        // For basis and hezhi any isrc other than "0" counts, but rcName is ""
                        // unless isrc is "1", so in practice the box is only checked for "1".
                        if (!val["isrc"].Equals("0"))
                        {
                            setFormControlsVal(forms, rcName, "1");
                        }

                    }
                    else if (name.Equals("shape"))
                    {
                        // For shape, value is a comma list of CheckBox name suffixes, and each one
                        // is checked under textName.
                        fuzhiHzCheckBox(forms, textName, value);
                        // 容错 1
                        if (val["isrc"].Equals("1"))
                        {
                            setFormControlsVal(forms, rcName, "1");
                        }
                    }
                    else if (name.Equals("hm_zu") || name.Equals("dm_zh") || name.Equals("mchc") || name.Equals("dwfs") || name.Equals("dzfj"))
                    {
                        // The group condition forms restore text, radio and the optional isrc box
                        // the same way as basis. Names not listed in any branch are ignored.
                        setFormControlsVal(forms, textName, value);

                        setFormControlsVal(forms, setKillName, value);

                        if (val["isrc"].Equals("1"))
                        {
                            setFormControlsVal(forms, rcName, "1");
                        }
                    }
                }
            }
            else
            {
                // Group records carry their own area name and an embedded list of rows, so they
                // are restored into a data grid rather than into a single TextBox.
                dealWithMoreTerm(forms, val, name);
            }
        }
        /// <summary>
        ///  处理合集
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="val"></param>
        /// <param name="name"></param>
        public void dealWithMoreTerm(Form forms, Dictionary<String, String> val, String name)
        {
            // A plain pass-through so loading grouped records has one entry point; all the work
            // happens in dealWithZhTerm.
            dealWithZhTerm(forms, val, name);
        }

        /// <summary>
        /// 加载组合条件
        /// </summary>
        public void dealWithZhTerm(Form forms, Dictionary<String, String> val, String name)
        {
            // Each of the four flag boxes, area + "_use", "_isrc", "_lmyg" and "_isrepeat", is set
            // explicitly to "1" or "0". A key missing from the record therefore unchecks its box
            // instead of leaving an older state in place.
            if (val.ContainsKey("is_use") && val["is_use"].Equals("1"))
            {
                setFormControlsVal(forms, val["area"] + "_use", "1");
            }
            else
            {
                setFormControlsVal(forms, val["area"] + "_use", "0");
            }
            if (val.ContainsKey("isrc") && val["isrc"].Equals("1"))
            {
                setFormControlsVal(forms, val["area"] + "_isrc", "1");
            }
            else
            {
                setFormControlsVal(forms, val["area"] + "_isrc", "0");
            }
            if (val.ContainsKey("lmyg") && val["lmyg"].Equals("1"))
            {
                setFormControlsVal(forms, val["area"] + "_lmyg", "1");
            }
            else
            {
                setFormControlsVal(forms, val["area"] + "_lmyg", "0");
            }
            if (val.ContainsKey("isrepeat") && val["isrepeat"].Equals("1"))
            {
                setFormControlsVal(forms, val["area"] + "_isrepeat", "1");
            }
            else
            {
                setFormControlsVal(forms, val["area"] + "_isrepeat", "0");
            }


            // rongcuo "2_0" becomes "2" in area + "_rc_1" and "0" in area + "_rc_2". These are
            // DomainUpDown controls, so their Text is set; a value without "_" makes rc[1] throw.
            if (val.ContainsKey("rongcuo"))
            {
                String[] rc = val["rongcuo"].Split('_');
                setFormControlsVal(forms, val["area"] + "_rc_1", rc[0]);
                setFormControlsVal(forms, val["area"] + "_rc_2", rc[1]);
            }

            // zs_rc and zl_rc appear instead of rongcuo when dealWithDomainUpDownRc found all four
            // zs and zl controls filled, and they restore those pairs the same way.
            if (val.ContainsKey("zs_rc"))
            {
                String[] zs_rc = val["zs_rc"].Split('_');
                setFormControlsVal(forms, val["area"] + "_zsrc_1", zs_rc[0]);
                setFormControlsVal(forms, val["area"] + "_zsrc_2", zs_rc[1]);
            }

            if (val.ContainsKey("zl_rc"))
            {
                String[] zl_rc = val["zl_rc"].Split('_');
                setFormControlsVal(forms, val["area"] + "_zlrc_1", zl_rc[0]);
                setFormControlsVal(forms, val["area"] + "_zlrc_2", zl_rc[1]);
            }

            // Each inner condition becomes one row of grid "gv_" + area, with cells in columns
            // area + "_t", area + "_out" and area + "_r", the same columns getDataGridViewData
            // reads back when saving.
            if (val.ContainsKey("condition"))
            {
                List<Dictionary<string, string>> termData = jsonToListd(val["condition"]);
                if (termData.Count > 0)
                {
                    Dictionary<string, string> tempdata = new Dictionary<string, string>();
                    String rcTf = "False";
                    foreach (Dictionary<string, string> itme in termData)
                    {
                        // One dictionary is reused and cleared for every item. This works because
                        // addDataGridViewOne copies the values into cells immediately and keeps no
                        // reference.
                        tempdata.Clear();
                        tempdata.Add(val["area"] + "_t", itme["val"]);

                        if (itme.ContainsKey("outnum"))
                        {
                            tempdata.Add(val["area"] + "_out", itme["outnum"]);
                        }


                        // The checkbox column stores "True" or "False" as text, matching the
                        // EditedFormattedValue "True" test in getDataGridViewData. Every item must
                        // have an isrc key.
                        rcTf = itme["isrc"] == "1" ? "True" : "False";
                        tempdata.Add(val["area"] + "_r", rcTf);
                        addDataGridViewOne(forms, tempdata, "gv_" + val["area"]);
                    }
                }
            }
        }
        /// <summary>
        /// Returns nText + "_r" only when val is "1", for example "hz_0" becomes "hz_0_r".
        /// Otherwise it returns "", which callers pass on so that setFormControlsVal does nothing.
        /// </summary>
        public String dealWithFilterTermIsrc(String val, String nText)
        {
            String result = "";
            if (val.Length > 0 && nText.Length > 0)
            {
                if (val.Equals("1"))
                {
                    result = nText + "_r";
                }
            }
            return result;
        }
        /// <summary>
        /// Picks the radio to check: "1" gives nText + "_s" and any other non-empty value gives
        /// nText + "_d". An empty val or name gives "", meaning no radio.
        /// </summary>
        public String dealWithFilterTermSetKill(String val, String nText)
        {

            String result = "";
            if (val.Length > 0 && nText.Length > 0)
            {
                if (val.Equals("1"))
                {
                    result = nText + "_s";
                }
                else
                {
                    result = nText + "_d";
                }

            }
            return result;
        }
        /// <summary>
        /// Rebuilds a panel's control name by joining the non-empty termtype, chdterm, chdt and
        /// group with "_". For example {termtype:"lm", chdterm:"0", chdt:"1"} gives "lm_0_1", and
        /// an empty dictionary gives "".
        /// </summary>
        public String dealWithFilterTermName(Dictionary<String, String> val)
        {
            String result = "";

            if (val.Count > 0)
            {

                if (val.ContainsKey("termtype") && val["termtype"].Length > 0)
                {
                    result = val["termtype"];
                }
                if (val.ContainsKey("chdterm") && val["chdterm"].Length > 0)
                {
                    // When entitys.bits is "2" or "4", a dw chdterm is raised by one, reversing
                    // the decrement in dealWithPanel. Panel p_dw_3 is saved with chdterm "2" and
                    // comes back as "dw_3".
                    if ((entitys.bits.Equals("2") || entitys.bits.Equals("4")) && val["termtype"].Equals("dw"))
                    {

                        result = result + "_" + (int.Parse(val["chdterm"]) + 1).ToString();
                    }
                    else
                    {
                        result = result + "_" + val["chdterm"];
                    }
                }
                if (val.ContainsKey("chdt") && val["chdt"].Length > 0)
                {

                    result = result + "_" + val["chdt"];
                }

                if (val.ContainsKey("group") && val["group"].Length > 0)
                {

                    result = result + "_" + val["group"];
                }
            }
            return result;
        }


        /// <summary>
        /// Turns a saved value back into TextBox text. For basis, "1,3,5" becomes "135", reversing
        /// dealWithVal's comma join. For hezhi, "10,12" becomes "10 12", reversing dealKgWithVal.
        /// For mchc, commas are dropped unless entitys.bits is "3". Other names, including shape
        /// and hm_zu, pass through unchanged.
        /// </summary>
        public String dealWithFilterTerm(String name, String val)
        {
            String result = val;
            if (val.Length > 0)
            {

                if (name.Equals("basis"))
                {
                    result = val.Replace(",", "");
                }
                else if (name.Equals("hezhi"))
                {
                    result = val.Replace(",", " ");
                }
                else if (name.Equals("shape"))
                {
                    result = val;
                }
                else if (name.Equals("hm_zu"))
                {
                    result = val;
                }
                else if (name.Equals("mchc"))
                {

                    if (entitys.bits.Equals("3"))
                    {
                        result = val;
                    }
                    else
                    {
                        result = val.Replace(",", "");
                    }

                }


            }
            return result;
        }
        /// <summary>
        /// 容错设置
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="Rctext">容错文本2_0</param>
        /// <param name="tf">任选容错 </param>
        public void fuzhiRc(Form forms, String Rctext, String tf)
        {
            // Rctext has the form "2_0" as written by geTrc: 2 goes to t_rc_1 and 0 to t_rc_2, as
            // combo positions. tf "F" checks f_rc and any other value checks t_rc. An empty Rctext
            // leaves every control unchanged.
            if (Rctext.Length > 0)
            {
                String[] rc = Rctext.Split('_');
                fuzhiComboBox(forms, "t_rc_1", int.Parse(rc[0]));
                fuzhiComboBox(forms, "t_rc_2", int.Parse(rc[1]));
                if (tf.Equals("F"))
                {
                    fuzhiRadioButton(forms, "f_rc");
                }
                else
                {
                    fuzhiRadioButton(forms, "t_rc");
                }
            }
        }
        /// <summary>
        ///复制和值选中
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void fuzhiHzCheckBox(Form forms, String names, String val)
        {
            // Checks one CheckBox per comma item, named names + "_" + item; for example names
            // "dx_0" with val "1,0" checks dx_0_1 and dx_0_0. If a name is missing, Find returns
            // an empty array and [0] throws. The catch then shows the message and the items after
            // it stay unchecked.
            try
            {
                if (names.Length > 0)
                {
                    String[] dataArr = val.Split(',');
                    String bName = "";
                    for (int i = 0; i < dataArr.Length; i++)
                    {
                        bName = names + "_" + dataArr[i];
                        Control myControl = forms.Controls.Find(bName, true)[0];

                        System.Windows.Forms.CheckBox checkBoxObject = (CheckBox)myControl;
                        checkBoxObject.Checked = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        public void getsFilterDala(Form form)
        {
            try
            {
                // The main query. It collects the saved settings, posts them, narrows the two
                // returned lists by the tool data, shows them, and stores the counts. Every value
                // is read from the settings file, so the forms must have been saved before this
                // runs.
                entitys entity = new entitys();
                String filterData = hqFilterData();
                String zszlfk = readFilterData("zszlfk");
                String is_bun = readFilterData("is_bun");
                String jhtool = readFilterData("jihetool");
                String jiaojitool = readFilterData("jiaojitool");
                // When a tool key was never saved, jhtool or jiaojitool is "". The "!= \"\"" test
                // at the start of each narrowing condition then short-circuits before the
                // deserialized dictionary is used.
                Dictionary<String, String> jsonHashTableJihe = JsonConvert.DeserializeObject<Dictionary<String, String>>(jhtool);
                Dictionary<String, String> jsonHashTableJj = JsonConvert.DeserializeObject<Dictionary<String, String>>(jiaojitool);
                // The request JSON is sent as the value of one form field named paramInfo. The
                // calling thread blocks until HttpPost has read the whole response.
                String strResult = HttpPost(entity.postUrl, "paramInfo=" + filterData);
                // On success the response must contain info, pcinfo and amount, and on failure
                // resMeg. A missing key throws KeyNotFoundException, which the outer catch turns
                // into a message box.
                Dictionary<String, String> jsonHashTable = JsonConvert.DeserializeObject<Dictionary<String, String>>(strResult);
                int PCnums = 0;
                // resCode "0" means success; any other value shows resMeg and resets the saved
                // results to empty.
                if (jsonHashTable["resCode"].Equals("0"))
                {

                    // 交集数据
                    String resPoInfo = jsonHashTable["info"];
                    String resPcInfo = jsonHashTable["pcinfo"];

                    // First narrowing step, used only when jihetool is saved with is_filter "1"
                    // and a non-empty val. Items of info that appear in the tool's space-separated
                    // val are kept, and all others are moved onto the pcinfo list. For example,
                    // info "123 456 789", val "456 789 000" and pcinfo "111" give info "456 789"
                    // and pcinfo "111 123". The literal text "null" counts as no data.
                    if (jhtool != "" && jsonHashTableJihe.ContainsKey("is_filter") && jsonHashTableJihe["is_filter"].Equals("1") && jsonHashTableJihe.ContainsKey("val") && jsonHashTableJihe["val"].Length > 0 && !string.IsNullOrEmpty(resPoInfo) && resPoInfo.Length > 0 && !resPoInfo.Equals("null"))
                    {
                        List<String> jiaojiArray = jsonHashTableJihe["val"].Trim().Split(' ').ToList();
                        List<String> dataArray = resPoInfo.Split(' ').ToList();
                        List<String> dataArray1 = null;
                        if (!string.IsNullOrEmpty(resPcInfo) && resPcInfo.Length > 0 && !resPcInfo.Equals("null"))
                        {
                            dataArray1 = resPcInfo.Split(' ').ToList();
                        }
                        else
                        {
                            dataArray1 = new List<String>();
                        }
                        // tempjhList keeps the matching items in their original order, and
                        // dataArray1 collects the previous pcinfo plus every rejected item.
                        List<String> tempjhList = new List<String>();
                        foreach (String str in dataArray)
                        {
                            if (jiaojiArray.Contains(str))
                            {
                                tempjhList.Add(str);
                            }
                            else
                            {
                                dataArray1.Add(str);
                            }
                        }
                        resPoInfo = String.Join(" ", tempjhList.ToArray());
                        resPcInfo = String.Join(" ", dataArray1.ToArray());
                    }
                    // The second step repeats the split using jiaojitool's jiaojidata list on the
                    // result of the first step, so an item stays in info only if it passes both
                    // enabled tools.
                    if (jiaojitool != "" && jsonHashTableJj.ContainsKey("is_filter") && jsonHashTableJj["is_filter"].Equals("1") && jsonHashTableJj.ContainsKey("val") && jsonHashTableJj["val"].Length > 0 && !string.IsNullOrEmpty(resPoInfo) && resPoInfo.Length > 0 && !resPoInfo.Equals("null"))
                    {

                        List<String> jiaojiArray = jsonHashTableJj["jiaojidata"].Trim().Split(' ').ToList();
                        List<String> dataArray = resPoInfo.Split(' ').ToList();
                        List<String> dataArray1 = null;
                        if (!string.IsNullOrEmpty(resPcInfo) && resPcInfo.Length > 0 && !resPcInfo.Equals("null"))
                        {
                            dataArray1 = resPcInfo.Split(' ').ToList();
                        }
                        else
                        {
                            dataArray1 = new List<String>();
                        }
                        List<String> tempjhList = new List<String>();
                        foreach (String str in dataArray)
                        {
                            if (jiaojiArray.Contains(str))
                            {
                                tempjhList.Add(str);
                            }
                            else
                            {
                                dataArray1.Add(str);
                            }

                        }
                        resPoInfo = String.Join(" ", tempjhList.ToArray());
                        resPcInfo = String.Join(" ", dataArray1.ToArray());
                    }

                    // With is_bun "1", addClearBun in add mode appends any of "000" to "999" that
                    // are missing, and amount is replaced by the new count. For example, 100
                    // returned items with no triples give amount "110", so the saved count can
                    // differ from the server's.
                    if (!string.IsNullOrEmpty(resPoInfo) && resPoInfo.Length > 0 && !resPoInfo.Equals("null"))
                    {
                        String[] rcAarry = resPoInfo.Split(' ');
                        if (is_bun.Equals("1"))
                        {
                            rcAarry = addClearBun(rcAarry, 1);
                        }
                        jsonHashTable["amount"] = rcAarry.Length.ToString();

                        if (zszlfk.Equals("1"))
                        {

                            // With zszlfk "1", gldata becomes a grouped ListBox layout with 12
                            // items per row; otherwise it receives one space-separated string.
                            zszlfkFilterData(form, "gldata", rcAarry, 12);

                        }
                        else
                        {
                            setFormControlsVal(form, "gldata", String.Join(" ", rcAarry));
                        }
                    }

                    if (!string.IsNullOrEmpty(resPcInfo) && resPcInfo.Length > 0 && !resPcInfo.Equals("null"))
                    {
                        String[] rcAarry = resPcInfo.Split(' ');
                        // PCnums is counted before addClearBun removes the triple-digit items. So
                        // 20 excluded items that include "111" give the caption 20 while the list
                        // shows 19.
                        PCnums = rcAarry.Length;
                        if (is_bun.Equals("1"))
                        {
                            rcAarry = addClearBun(rcAarry, 0);
                        }
                        if (zszlfk.Equals("1"))
                        {
                            // Both calls set the DataSource of the same pcdata ListBox, and the
                            // grouped layout from zszlfkFilterData, which runs second, is the one
                            // that remains.
                            setFormControlsVal(form, "pcdata", String.Join(" ", rcAarry));
                            zszlfkFilterData(form, "pcdata", rcAarry, 12);

                        }
                        else
                        {
                            setFormControlsVal(form, "pcdata", String.Join(" ", rcAarry));

                        }

                    }
                    // 缩水注数
                    Form forms = form.Owner;
                    // form.Owner must be set, otherwise this throws. fuzhiTextBox does nothing if
                    // the owner has no filterNums TextBox. The three saves below store the
                    // server's original info and pcinfo, not the narrowed lists shown in gldata
                    // and pcdata, while filterNums stores amount, which may have been recounted.
                    fuzhiTextBox(forms, "filterNums", jsonHashTable["amount"]);

                    // 数据过滤数据
                    saveFilterData("filterInfo", jsonHashTable["info"]);

                    // 数据过滤数据
                    saveFilterData("filterPcInfo", jsonHashTable["pcinfo"]);

                    // 数据过滤数据
                    saveFilterData("filterNums", jsonHashTable["amount"]);



                    // The caption lines only run when the form has the gb_1 and gb_3 group boxes,
                    // so forms without them still receive the data.
                    if (form.Controls.Find("gb_1", true).Count() > 0)
                    {
                        Control giizldata = form.Controls.Find("gb_1", true)[0];
                        GroupBox gldataGb = (GroupBox)giizldata;
                        gldataGb.Text = "缩水注数：" + jsonHashTable["amount"];
                    }

                    if (form.Controls.Find("gb_3", true).Count() > 0)
                    {
                        Control giizldata = form.Controls.Find("gb_3", true)[0];
                        GroupBox pcdataGb = (GroupBox)giizldata;
                        pcdataGb.Text = "排除号码注数：" + PCnums;
                    }
                }
                else
                {
                    // On failure the owner's count is set to "0", and the three saved values are
                    // cleared so later reads see no result.
                    MessageBox.Show(jsonHashTable["resMeg"]);
                    // 缩水注数 
                    Form forms = form.Owner;

                    fuzhiTextBox(forms, "filterNums", "0");

                    // 数据过滤数据
                    saveFilterData("filterInfo", "");

                    // 数据过滤数据
                    saveFilterData("filterPcInfo", "");

                    // 数据过滤数据
                    saveFilterData("filterNums", "0");
                }

                // This runs after both paths, so res_sort is rebuilt from whatever gldata and
                // pcdata hold now, even when the request failed.
                sort_more(form);

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public void getsDjFilterDala(Form form)
        {

            try
            {

                // Variant for the result form. hqDjFilterData returns "" when the djdata control
                // is blank or missing, and then nothing is sent.
                entitys entity = new entitys();
                String filterData = hqDjFilterData(form);
                if (filterData == null || "".Equals(filterData))
                {
                    return;
                }
                String strResult = HttpPost(entity.postDjUrl, "paramInfo=" + filterData);
                // The reply is parsed loosely as a Hashtable. Success requires resCode equal to
                // the string "0"; other codes leave the grid unchanged and show no message.
                Hashtable jsonHashTable = JsonConvert.DeserializeObject<Hashtable>(strResult);
                if (jsonHashTable["resCode"].Equals("0"))
                {
                    // The grid is cleared only on success, so a failed request keeps the rows from
                    // the previous run.
                    clearDtaGridView(form, "filterTerm");
                    List<Hashtable> djLisit = JsonConvert.DeserializeObject<List<Hashtable>>((String)jsonHashTable["info"]);
                    foreach (Hashtable tempData in djLisit)
                    {
                        // Nested JSON held in a Hashtable value is not a List<Hashtable>, so each
                        // condition is serialized back to text and parsed again into that shape
                        // before it is walked.
                        String strTerm = JsonConvert.SerializeObject(tempData["condition"]);
                        List<Hashtable> termList = JsonConvert.DeserializeObject<List<Hashtable>>(strTerm);
                        dealWithTermInfo(form, termList);

                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        /// <summary>
        /// 字符串排序
        /// </summary>
        /// <param name="form"></param>
        public void sort_more(Form form)
        {
            // Reads gldata, pcdata, show_n and min_front from the same form and passes the two
            // space-split lists to funclass.moreSorts. The results then fill the res_sort control.
            funclass funcll = new funclass();
            String result = getFormControlsVal(form, "gldata");
            String pcresult = getFormControlsVal(form, "pcdata");
            String show_n = getFormControlsVal(form, "show_n");
            String min_front = getFormControlsVal(form, "min_front");

            String[] resulArray = funcll.moreSorts(result.Split(' '), min_front);
            String[] resulArray2 = funcll.moreSorts(pcresult.Split(' '), min_front);
            String outGz = "";
            String pcGz = "";
            String resoutGz = "";
            List<String> dataArray = new List<String>();

            // show_n "1" takes element [1] of each moreSorts result, and any other value takes
            // element [0]; the same choice applies to both lists.
            if (show_n.Equals("1"))
            {
                outGz = resulArray[1];
            }
            else
            {
                outGz = resulArray[0];
            }
            if (show_n.Equals("1"))
            {
                pcGz = resulArray2[1];
            }
            else
            {
                pcGz = resulArray2[0];
            }


            // Only non-empty results get a line. Each line is a fixed heading and the result
            // joined by "|".
            if (outGz != null && outGz.Length > 0)
            {
                dataArray.Add("杀号结果排序|" + outGz);
            }
            if (pcGz != null && pcGz.Length > 0)
            {
                dataArray.Add("排除号码排序|" + pcGz);
            }

            // Headings and results are joined by "|" and split again, so filterData with n = 1
            // puts every piece on its own line. For example, one heading with result "A" gives
            // "heading \r\nA \r\n".
            resoutGz = String.Join("|", dataArray);
            filterData(form, "res_sort", resoutGz.Split('|'), 1);
        }

        /// <summary>
        /// 添加或去除豹子号码
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public String[] addClearBun(String[] val, int t)
        {
            // t == 1 appends each of "000" to "999" that is missing, in table order. Any other t
            // removes each one it finds. For example, ["123","111"] with t = 1 gives 11 items, and
            // with t = 0 gives ["123"]. An empty input is returned empty in both modes, and
            // List.Remove drops only the first copy of a duplicate.
            String[] result = null;
            String[] bunArr = { "000","111","222","333","444","555","666","777","888","999"};
            List<String> tempList = val.ToList();
            if (val.Length != 0)
            {
                
                for (int j = 0; j < bunArr.Length; j++)
                {
                    if (t ==1)
                    {
                        if (tempList.IndexOf(bunArr[j]) < 0)
                        {
                            tempList.Add(bunArr[j]);
                        }
                    }
                    else
                    {
                        if (tempList.IndexOf(bunArr[j]) > -1)
                        {
                            tempList.Remove(bunArr[j]);
                        }
                    }
                
                
                }
            }
            result = tempList.ToArray();
            return result;
        }
        /// <summary>
        /// 获取组合控件选择的数据转换
        /// </summary>
        /// <param name="form"></param>
        public void getsTermData(Form form)
        {
            // Kept as a separate entry point for callers; it only forwards to getsTermInfo.
            getsTermInfo(form);
        }


        public void getsTermInfo(Form form)
        {
            try
            {
                // Appends one filterTerm row per saved leaf condition, reading the form keys in a
                // fixed order: basis, hezhi, shape, hm_zu, dm_zh, mchc, dwfs, dzfj, then jihetool.
                // The grid is not cleared here, so callers must clear it first if they want a
                // fresh list.
                String basis = readFilterData("basis");
                String hezhi = readFilterData("hezhi");
                String shape = readFilterData("shape");
                String hm_zu = readFilterData("hm_zu");
                String dm_zh = readFilterData("dm_zh");
                String mchc = readFilterData("mchc");
                String dwfs = readFilterData("dwfs");
                String dzfj = readFilterData("dzfj");
                String jihetool = readFilterData("jihetool");

                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                if (basis.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(basis);
                    // condition holds a JSON array of terms. dealWithTermInfo descends into any
                    // item that has its own condition and adds a row for each leaf, tagging it
                    // with the area name given here.
                    dealWithTermInfo(form, jsonData["condition"], "basis");
                }
                if (hezhi.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(hezhi);
                    dealWithTermInfo(form, jsonData["condition"], "hezhi");
                }
                if (shape.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(shape);
                    dealWithTermInfo(form, jsonData["condition"], "shape");
                }
                if (hm_zu.Length > 0)
                {
                    jsonData.Clear();
                    
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(hm_zu);

                    // For grouped forms, groups whose is_use is not "1" are dropped first. An
                    // all-disabled form returns an empty dictionary and adds no rows.
                    jsonData = jugeTermIsUser(jsonData);
                    if (jsonData.Count > 0)
                    {
                        dealWithTermInfo(form, jsonData["condition"], "hm_zu");
                    }
                }
                if (dm_zh.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(dm_zh);

                    jsonData = jugeTermIsUser(jsonData);
                    if (jsonData.Count > 0)
                    {
                        dealWithTermInfo(form, jsonData["condition"], "dm_zh");
                    }

                }
                if (mchc.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(mchc);
                    jsonData = jugeTermIsUser(jsonData);
                    if (jsonData.Count > 0)
                    {
                        dealWithTermInfo(form, jsonData["condition"], "mchc");
                    }
                }
                if (dwfs.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(dwfs);
                    jsonData = jugeTermIsUser(jsonData);
                    if (jsonData.Count > 0)
                    {
                        dealWithTermInfo(form, jsonData["condition"], "dwfs");
                    }
                }
                if (dzfj.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(dzfj);
                    jsonData = jugeTermIsUser(jsonData);
                    if (jsonData.Count > 0)
                    {
                        dealWithTermInfo(form, jsonData["condition"], "dzfj");
                    }
                }
                if (jihetool.Length > 0)
                {
                    jsonData.Clear();
                    jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(jihetool);
                    // A saved jihetool with is_filter "1" is wrapped as a one-item term list with
                    // setkill "0" and isrc "0". It then shows as a row labelled by the "jihetool"
                    // entry of termDataInfo, with the tool's values as text.
                    if (!"".Equals(jsonData) && jsonData.ContainsKey("is_filter") && jsonData["is_filter"].Equals("1"))
                    {

                        Dictionary<String, String> termInfo = new Dictionary<string, string>();
                        List<Dictionary<String, String>> termList = new List<Dictionary<string, string>>();
                        termInfo.Add("termtype", "jihetool");
                        termInfo.Add("chdterm", "");
                        termInfo.Add("chdt", "");

                        termInfo.Add("setkill", "0");
                        termInfo.Add("isrc", "0");
                        termInfo.Add("val", jsonData["val"]);

                        termList.Add(termInfo);
                        dealWithTermInfo(form, ListToJson(termList), "jihetool");
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Walks a JSON array of terms for the string-based (saved settings) path. Items with their
        /// own "condition" are recursed into, to any depth, and leaves become rows of filterTerm.
        /// An empty string or empty array adds nothing.
        /// </summary>
        public void dealWithTermInfo(Form form, String term, String area)
        {
            if (term.Length > 0)
            {
                List<Dictionary<String, String>> dicList = jsonToListd(term);
                if (dicList.Count > 0)
                {
                    foreach (Dictionary<String, String> tempdic in dicList)
                    {

                        if (tempdic.ContainsKey("condition"))
                        {
                            dealWithTermInfo(form, tempdic["condition"], area);
                        }
                        else
                        {
                            dealWithdDtaGridView(form, tempdic, "filterTerm", area);
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Same walk for parsed server replies. Nested conditions are round-tripped through JSON
        /// text to get a List&lt;Hashtable&gt;, and leaves go to the Hashtable overload of
        /// dealWithdDtaGridView, which also colours rows marked isTrue "0".
        /// </summary>
        public void dealWithTermInfo(Form form, List<Hashtable> term)
        {
            if (term.Count > 0)
            {
                foreach (Hashtable tempdic in term)
                {

                    if (tempdic.ContainsKey("condition"))
                    {
                        String strTerm = JsonConvert.SerializeObject(tempdic["condition"]);
                        List<Hashtable> termList = JsonConvert.DeserializeObject<List<Hashtable>>(strTerm);
                        dealWithTermInfo(form, termList);
                    }
                    else
                    {
                        dealWithdDtaGridView(form, tempdic, "filterTerm");
                    }
                }
            }

        }

        /// <summary>
        /// 获取过滤数据
        /// </summary>
        public String hqFilterData()
        {
            // Builds the request for getsFilterDala from the settings file and entitys.bits. ball
            // holds bits copies of the digit list, zs_rc, zl_rc and type are copied as saved, and
            // condition is the combined term array from hqTermInfo.
            String result = "";
            // 容错
            String rszs = readFilterData("zs_rc");
            String rszl = readFilterData("zl_rc");
            // 容错位置
            String rsw = readFilterData("type");
            // 胆、杀位数控制

            String bitsNums = entitys.bits;
            // 胆、杀号值
            String ballVal = "";
            // entitys.bits must be an integer string or int.Parse throws. For example "3" gives
            // three "0,...,9" lists joined by "!".
            ballVal = getBallStr(int.Parse(bitsNums));
            // 所有范围数据
            String termData = hqTermInfo();
            // 组装数据
			Dictionary<String, String> postData = new Dictionary<String, String>();
            postData.Add("ball", ballVal);
            postData.Add("bits", bitsNums);
            postData.Add("type", rsw);
            postData.Add("zs_rc", rszs);
            postData.Add("zl_rc", rszl);
            postData.Add("condition", termData);

            // Six keys are always added, so ObjToJson never returns "" here, although condition
            // itself may be "" when nothing is saved.
            result = ObjToJson(postData);

            return result;
        }

        /// <summary>
        /// 获取杀胆号码
        /// </summary>
        /// <param name="form"></param>
        public String hqDjFilterData(Form form)
        {
            // Same request shape as hqFilterData, but ball is the text of the djdata control on
            // the given form instead of generated digit lists.
            String result = "";
            // 容错
            String rszs = readFilterData("zs_rc");
            String rszl = readFilterData("zl_rc");
            // 容错位置
            String rsw = readFilterData("type");
            // 胆、杀位数控制

            String bitsNums = entitys.bits;
            // 杀胆号码
            String ballVal = getFormControlsVal(form, "djdata");

            
            // getFormControlsVal returns "" for a missing control, so both a blank and an absent
            // djdata end here with "", which getsDjFilterDala treats as "do not send".
            if (ballVal == null || "".Equals(ballVal.Trim()))
            {
                return "";
            }
            // 所有范围数据
            String termData = hqTermInfo();
            // 组装数据
            Dictionary<String, String> postData = new Dictionary<String, String>();
            postData.Add("ball", ballVal);
            postData.Add("bits", bitsNums);
            postData.Add("type", rsw);
            postData.Add("zs_rc", rszs);
            postData.Add("zl_rc", rszl);
            postData.Add("condition", termData);

            result = ObjToJson(postData);

            return result;
        }


        /// <summary>
        /// 获取位数
        /// </summary>
        /// <param name="n"></param>
        /// <returns></returns>
        public String getBallStr(int n)
        {
            // n > 1 gives n copies of "0,1,...,9" joined by "!"; for example n = 2 gives
            // "0,1,2,3,4,5,6,7,8,9!0,1,2,3,4,5,6,7,8,9". Any n of 1 or less, including 0 or a
            // negative number, gives a single copy.
            String result = "";
            String num = "0,1,2,3,4,5,6,7,8,9";
            if (n > 1)
            {
                List<String> strArray = new List<String>();
                for (int i = 1; i <= n; i++)
                {
                    strArray.Add(num);
                }
                result = String.Join("!", strArray);
            }
            else
            {
                result = num;
            }
            return result;
        }

        /// <summary>
        /// 获取所有条件过滤
        /// </summary>
        public String hqTermInfo()
        {
            // Merges every saved condition record into one JSON array for the request. basis,
            // hezhi and shape are added as saved. The grouped forms go through two filters first,
            // and records left empty are skipped. With no saved records the result is "".
            String result = "";
            List<Dictionary<String, String>> list = new List<Dictionary<string, string>>();
            String basis = readFilterData("basis");
            String hezhi = readFilterData("hezhi");
            String shape = readFilterData("shape");
            String hm_zu = readFilterData("hm_zu");
            String dm_zh = readFilterData("dm_zh");
            String mchc = readFilterData("mchc");

            //获取常规

            String dwfs = readFilterData("dwfs");
            String dzfj = readFilterData("dzfj");



            if (basis.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(basis);
                list.Add(jsonData);

            }
            if (hezhi.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(hezhi);
                list.Add(jsonData);
            }
            if (shape.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(shape);
                list.Add(jsonData);
            }

            //获取组合

            if (hm_zu.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                // Two filters apply in turn. dealWithHmZuData drops groups with is_use "0" but
                // keeps groups that have no is_use key, and jugeTermIsUser then keeps only is_use
                // "1". So groups with is_use "1", "0" and missing end up as just the first one.
                jsonData = dealWithHmZuData(JsonConvert.DeserializeObject<Dictionary<String, String>>(hm_zu));
                jsonData = jugeTermIsUser(jsonData);
                if (jsonData.Count > 0)
                {
                    list.Add(jsonData);
                }
            }
            if (dm_zh.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = dealWithHmZuData(JsonConvert.DeserializeObject<Dictionary<String, String>>(dm_zh));
                jsonData = jugeTermIsUser(jsonData);
                if (jsonData.Count > 0)
                {
                    list.Add(jsonData);
                }

            }
            if (mchc.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = dealWithHmZuData(JsonConvert.DeserializeObject<Dictionary<String, String>>(mchc));
                jsonData = jugeTermIsUser(jsonData);
                if (jsonData.Count > 0)
                {
                    list.Add(jsonData);
                }
            }
            if (dwfs.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = dealWithHmZuData(JsonConvert.DeserializeObject<Dictionary<String, String>>(dwfs));
                jsonData = jugeTermIsUser(jsonData);
                if (jsonData.Count > 0)
                {
                    list.Add(jsonData);
                }
            }
            if (dzfj.Length > 0)
            {
                Dictionary<String, String> jsonData = new Dictionary<string, string>();
                jsonData = dealWithHmZuData(JsonConvert.DeserializeObject<Dictionary<String, String>>(dzfj));
                jsonData = jugeTermIsUser(jsonData);
                if (jsonData.Count > 0)
                {
                    list.Add(jsonData);
                }
            }

            // list keeps the fixed form order above, so the server always receives the records in
            // the same order.
            result = ListToJson(list);


           
            return result;

        }

        /// <summary>
        /// 判断data数据是否 is_use = 0没有条件
        /// </summary>
        /// <param name="data"></param>
        public Dictionary<String, String> jugeTermIsUser(Dictionary<String, String> data)
        {
            // Keeps only the condition entries with is_use "1". When some survive, the same
            // dictionary is changed in place and returned with the shorter condition; when none
            // survive, a new empty dictionary is returned. A non-empty input must have a condition
            // key.
            if (data.Count > 0)
            {

                List<Dictionary<String, String>> termDataList = new List<Dictionary<string, string>>();
                List<Dictionary<String, String>> jsonData = jsonToListd(data["condition"]);
                foreach (Dictionary<String, String> tdata in jsonData)
                {
                    if (tdata.ContainsKey("is_use") && tdata["is_use"].Equals("1"))
                    {
                        termDataList.Add(tdata);
                    }
                }
                if (termDataList.Count > 0)
                {
                    data["condition"] = ListToJson(termDataList);
                }
                else
                {
                    data = new Dictionary<String, String>();
                }
            }
            return data;
        }


        /// <summary>
        /// 获取一个区域数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="tname"></param>
        public Dictionary<String, String> obtainFilterData(Form form, String tname)
        {
            // Reads a condition form's current controls into the record that loadFilterData
            // expects: area, rctype, rongcuo from geTrc, and condition. When no control yields a
            // term, the dictionary is empty, obtainSaveData stores "", and loading then treats the
            // form as unsaved.
            Dictionary<String, String> data = new Dictionary<string, string>();
            List<Dictionary<String, String>> termData = new List<Dictionary<string, string>>();
            String strTermData = "";

            String[] rcArray = new String[2];
            rcArray = geTrc(form);

            // 0 basis 常规

            if (tname.Equals("basis") || tname.Contains("hezhi") || tname.Contains("shape") || tname.Equals("pform"))
            {
                // basis and pform must match exactly, while any name containing hezhi or shape
                // also selects this plain panel reader.
                termData = obtainData(form, tname);
            }
            else if (tname.Equals("hm_zu") || tname.Equals("dm_zh") || tname.Equals("mchc")
              || tname.Equals("dwfs") | tname.Equals("dzfj"))
            {
                // The grouped forms read both panels inside "g_" group boxes and data-grid group
                // boxes named with "dgv_".
                termData = obtainZhData(form, tname);
            }

            if (termData.Count > 0)
            {
                strTermData = ListToJson(termData);
                data.Add("area", tname);

                // 容错文本
                data.Add("rctype", rcArray[1]);
                data.Add("rongcuo", rcArray[0]);

                data.Add("condition", strTermData);
            }
            return data;


        }
        /// <summary>
        /// 获取基本数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="wfnames"></param>
        /// <returns></returns>
        public List<Dictionary<String, String>> obtainData(Form form, String wfnames)
        {
            // Visits only the form's direct children that are Panels whose name contains "p_"
            // anywhere, such as "p_hz_0". Panels that yield no value produce empty dictionaries
            // and are left out of the result.
            List<Dictionary<String, String>> result = new List<Dictionary<string, string>>();
            Dictionary<String, String> reData;
            foreach (Control con in form.Controls)
            {
                reData = new Dictionary<string, string>();
                if (con is Panel)
                {
                    if (con.Name.IndexOf("p_") > -1)
                    {
                        if (wfnames.Equals("shape"))
                        {
                            // Shape panels hold value CheckBoxes instead of a TextBox, so they
                            // need the CheckBox-based reader.
                            reData = dealWithShapePanel((Panel)con);
                        }
                        else
                        {
                            reData = dealWithPanel((Panel)con, wfnames);
                        }
                    }
                }
                if (reData.Count > 0)
                {
                    result.Add(reData);
                }
            }
            return result;
        }


        /// <summary>
        /// 获取组合数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="wfnames"></param>
        /// <returns></returns>
        public List<Dictionary<String, String>> obtainZhData(Form form, String wfnames)
        {
            // Looks only at top-level GroupBoxes. A name containing "g_" means its Panels are read
            // like basis panels. Otherwise a name containing "dgv_" means the whole box becomes
            // one grouped record built from its grid.
            List<Dictionary<String, String>> result = new List<Dictionary<string, string>>();
            Dictionary<String, String> reData;
            foreach (Control con in form.Controls)
            {
                reData = new Dictionary<string, string>();
                if (con is GroupBox)
                {

                    if (con.Name.IndexOf("g_") > -1)
                    {

                        foreach (Control chdCon in con.Controls)
                        {
                            if (chdCon is Panel)
                            {
                                if (chdCon.Name.IndexOf("p_") > -1)
                                {
                                    reData = dealWithPanel((Panel)chdCon, wfnames);
                                }
                            }
                            if (reData.Count > 0)
                            {
                                result.Add(reData);
                            }
                        }


                    }
                    else if (con.Name.IndexOf("dgv_") > -1)
                    {

                        // One record per data-grid group box, holding all its grid rows as that
                        // record's condition array.
                        reData = dealWithDataGv(form, (GroupBox)con, wfnames);
                        if (reData.Count > 0)
                        {
                            result.Add(reData);
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// 获取集合工具
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        /// <returns></returns>
        public String obtainToolData(Form form, String names)
        {
            // Reads a tool form into a flat dictionary and returns it as JSON, or "" when nothing
            // is collected. jihetool and sortstool are saved only when their main data is
            // non-empty. jiaojitool and result are always saved, even with an empty grid or text.
            // Unknown names give "".
            String result = "";
            String strData = "";
            Dictionary<String, String> dataDic = new Dictionary<string, string>();
            if (names.Equals("jihetool"))
            {
                strData = getFormControlsVal(form, "setData");
                String setDataNum = getFormControlsVal(form, "setData_num");
                String is_filter = getFormControlsVal(form, "is_filter");
                if (strData.Length > 0)
                {
                    dataDic.Add("val", strData);
                    dataDic.Add("num", setDataNum);
                    dataDic.Add("is_filter", is_filter);
                }
            }
            else if (names.Equals("sortstool"))
            {
                strData = getFormControlsVal(form, "listBox_data");
                if (strData.Length > 0)
                {
                    dataDic.Add("val", strData);
                }

            }
            else if (names.Equals("jiaojitool"))
            {
                // jiaojitool's grid rows are stored as a nested JSON array string under val,
                // alongside the raw text of every jj_ control.
                List<Dictionary<String, String>> tempList = getJiaoJiToolDataGridViewData(form, "gv_data");
                String duijiang = getFormControlsVal(form, "duijiang");
                String jiaoji_num = getFormControlsVal(form, "jiaoji_num");
                String jiaojidata = getFormControlsVal(form, "jiaojidata");
                String jj_zsrc_1 = getFormControlsVal(form, "jj_zsrc_1");
                String jj_zsrc_2 = getFormControlsVal(form, "jj_zsrc_2");
                String jj_zlrc_1 = getFormControlsVal(form, "jj_zlrc_1");
                String jj_zlrc_2 = getFormControlsVal(form, "jj_zlrc_2");
                String is_filter = getFormControlsVal(form, "is_filter");
                String vals = ListToJson(tempList);
                dataDic.Add("val", vals);
                dataDic.Add("is_filter", is_filter);
                dataDic.Add("duijiang", duijiang);
                dataDic.Add("jiaoji_num", jiaoji_num);
                dataDic.Add("jiaojidata", jiaojidata);
                dataDic.Add("jj_zsrc_1", jj_zsrc_1);
                dataDic.Add("jj_zsrc_2", jj_zsrc_2);
                dataDic.Add("jj_zlrc_1", jj_zlrc_1);
                dataDic.Add("jj_zlrc_2", jj_zlrc_2);
            }
            else if (names.Equals("result")) {
                String djdata = getFormControlsVal(form, "djdata");
                dataDic.Add("djdata", djdata);
            }

            if (dataDic.Count > 0)
            {
                result = ListToJson(dataDic);
            }
            return result;

        }
        /// <summary>
        /// 处理面板下的数据
        /// </summary>
        /// <param name="p"></param>
        /// <param name="wfnames"></param>
        /// <returns></returns>
        public Dictionary<String, String> dealWithPanel(Panel p, String wfnames)
        {
            // Parses a panel name of the form "p_<type>[_<chdterm>[_<chdt>[_<group>]]]". Its child
            // controls are matched by the name without the "p_" prefix. The name needs at least
            // two parts or pArray[1] throws.
            Dictionary<String, String> termInfo = new Dictionary<string, string>();
            String trsName = "";
            String chdterm = "";
            String chdt = "";
            String group = "";
            String pName = p.Name.ToString();
            String[] pArray = pName.Split('_');
            trsName = pArray[1];
            String tempPname = "";
            if (pArray.Length >= 3)
            {
                chdterm = pArray[2];
            }

            if (pArray.Length >= 4)
            {
                chdt = pArray[3];
            }

            if (pArray.Length >= 5)
            {
                group = pArray[4];
            }

            // Joins parts 1 onward with "_"; for example "p_hz_0" gives tempPname "hz_0", so the
            // TextBox must be "hz_0", the radios "hz_0_d" and "hz_0_s", and the CheckBox "hz_0_r".
            for (int i = 1; i < pArray.Length; i++)
            {
                if (i == pArray.Length - 1)
                {
                    tempPname += pArray[i];
                }
                else
                {
                    tempPname += pArray[i] + "_";
                }
            }
            String valStr = "";
            String setKill = "";
            String isrc = "";

            foreach (Control conCell in p.Controls)
            {
                if (conCell is TextBox)
                {

                    TextBox textCon = (TextBox)conCell;

                    // Only a TextBox named exactly tempPname yields text. That text is cleaned by
                    // the rule for this form type into a sorted comma list.
                    valStr = dealWithText((TextBox)conCell, tempPname, wfnames);
                }
                else if (conCell is RadioButton)
                {
                    RadioButton rvalButton = (RadioButton)conCell;

                    // dealWithRadio returns "" for a radio with another name. So setkill becomes
                    // "0" only when "_d" is checked and "1" only when "_s" is checked; with
                    // neither checked it stays "".
                    if (dealWithRadio(rvalButton, tempPname + "_d").Equals("1"))
                    {
                        setKill = "0";
                    }

                    else if (dealWithRadio(rvalButton, tempPname + "_s").Equals("1"))
                    {
                        setKill = "1";
                    }

                }
                else if (conCell is CheckBox)
                {
                    CheckBox isrcButton = (CheckBox)conCell;

                    isrc = dealWithCheckBox(isrcButton, tempPname + "_r");

                }

            }

            // An empty text means the panel has no condition, and an empty dictionary is returned
            // so obtainData skips it.
            if (valStr != "")
            {


                // For dw under bits "2" or "4", chdterm is stored one lower, so "3" becomes "2",
                // and dealWithFilterTermName adds the one back on load. chdterm must be numeric
                // here or int.Parse throws.
                if (entitys.bits.Equals("2") || entitys.bits.Equals("4"))
                {
                    if (trsName.Equals("dw"))
                    {
                        chdterm = (int.Parse(chdterm) - 1).ToString();
                    }
                }
                termInfo.Add("termtype", trsName);
                termInfo.Add("chdt", chdt);
                termInfo.Add("chdterm", chdterm);
                termInfo.Add("isrc", isrc);
                termInfo.Add("group", group);
                termInfo.Add("setkill", setKill);
                termInfo.Add("val", valStr);
            }

            return termInfo;
        }

        /// <summary>
        /// 处理数据列表区域的数据
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="p"></param>
        /// <param name="wfnames"></param>
        /// <returns></returns>
        public Dictionary<String, String> dealWithDataGv(Form forms, GroupBox p, String wfnames)
        {
            // Turns one data-grid group box into a grouped record. Its name is split on "_" and
            // everything after the first part names the sibling controls; for example "dgv_hz_0_0"
            // gives "hz_0_0", so the grid is "gv_hz_0_0" and the flags are "hz_0_0_use" and so on.
            Dictionary<String, String> termInfo = new Dictionary<string, string>();

            String[] names = p.Name.Split('_');
            String tname = ""; //hz_0_0
            String tNames = ""; //0_0
            String choiceVal = "0"; // 0
            String isrc = "0";
            String outnums = "";
            String isrepeat = "0";
            String valStr = "";

            // rctype is "T" when radio t_rc is checked, otherwise "F" when f_rc is checked, and ""
            // when neither exists or is checked.
            String rcTf = judegRcTF(forms);

            for (int i = 1; i < names.Length; i++)
            {
                if (i == names.Length - 1)
                {
                    tname += names[i];
                    tNames += names[i];
                }
                else
                {
                    tname += names[i] + "_";
                    tNames += names[i] + "_";
                }
            }

            // Each flag box is looked up anywhere on the form; a missing box reads as unchecked,
            // leaving the default "0" (or "" for lmyg).
            if (hqCheckBox(forms, tname + "_use"))
            {
                choiceVal = "1";
            }
            if (hqCheckBox(forms, tname + "_isrc"))
            {
                isrc = "1";
            }
            if (hqCheckBox(forms, tname + "_lmyg"))
            {
                outnums = "1";
            }
            if (hqCheckBox(forms, tname + "_isrepeat"))
            {
                isrepeat = "1";
            }


            // 容错处理
            String Rongcuo = dealWithDomainUpDownRc(forms, tname);
            // 获取datagridview的值
            valStr = getDealWithDataGridViewData(forms, "gv_" + tname, tname);

            // An empty grid gives valStr "", so the whole group is left out instead of saving a
            // record with no rows.
            if (valStr.Length > 0)
            {
                termInfo.Add("area", tNames);
                termInfo.Add("rctype", rcTf);
                // 添加 use
                termInfo.Add("is_use", choiceVal);

                // 添加 容错设置
                termInfo.Add("isrc", isrc);
                // A "|" means all four zs and zl controls were filled, so "1_2|3_4" is stored as
                // zs_rc "1_2" and zl_rc "3_4". Otherwise the plain pair, or "", goes under
                // rongcuo. dealWithZhTerm restores whichever keys are present.
                if (Rongcuo.Contains("|"))
                {
                    String[] rongcuoArr = Rongcuo.Split('|');
                    termInfo.Add("zs_rc", rongcuoArr[0]);
                    termInfo.Add("zl_rc", rongcuoArr[1]);
                }
                else
                {
                    termInfo.Add("rongcuo", Rongcuo);
                }

                termInfo.Add("condition", valStr);
                // 统一添加留码邮购
                if (!"".Equals(outnums))
                {
                    // lmyg is written only when its box is checked. isrepeat is written, as "1" or
                    // "0", only when the form has that box.
                    termInfo.Add("lmyg", outnums);
                }

                if (forms.Controls.Find(tname + "_isrepeat", true).Count() > 0)
                {
                    termInfo.Add("isrepeat", isrepeat);
                }

            }

            return termInfo;
        }

        /// <summary>
        /// 处理面板下的数据
        /// </summary>
        /// <param name="p"></param>
        /// <returns></returns>
        public Dictionary<String, String> dealWithShapePanel(Panel p)
        {
            // Reads a shape panel named "p_<type>[_<chdterm>[_<chdt>]]", and tempPname is built
            // from the non-empty parts. For example "p_dx_0" gives "dx_0", so "dx_0_r" is the isrc
            // box and every other checked box supplies a value.
            Dictionary<String, String> termInfo = new Dictionary<string, string>();

            String trsName = "";
            String chdterm = "";
            String chdt = "";
            String pName = p.Name.ToString();
            String[] pArray = pName.Split('_');
            String tempPname = pArray[1];
            trsName = pArray[1];
            if (pArray.Length >= 3)
            {
                chdterm = pArray[2];
            }

            if (pArray.Length >= 4)
            {
                chdt = pArray[3];
            }


            if (chdterm != String.Empty)
            {

                tempPname = tempPname + "_" + chdterm;
            }
            if (chdt != String.Empty)
            {

                tempPname = tempPname + "_" + chdt;
            }
            String valStr = "";
            String setKill = "0";
            String isrc = "";
            List<string> valList = new List<string>();
            foreach (Control conCell in p.Controls)
            {
                if (conCell is CheckBox)
                {
                    CheckBox valButton = (CheckBox)conCell;
                    String chkName = tempPname + "_r";
                    if (valButton.Name.Equals(chkName))
                    {
                        isrc = dealWithCheckBox(valButton, tempPname + "_r");
                    }
                    else
                    {
                        // A value box contributes the last "_" part of its name when checked; for
                        // example "dx_0_1" gives "1".
                        valStr = dealWithValCheckBox(valButton);

                    }
                }
                if (valStr.Length > 0)
                {
                    valList.Add(valStr);
                }
            }
            // Values follow the order of the panel's Controls collection. For example, dx_0_1 then
            // dx_0_0, both checked, give val "1,0". setkill is always "0" for shapes.
            if (valList.Count > 0)
            {
                valStr = String.Join(",", valList.ToArray());

                termInfo.Add("termtype", trsName);
                termInfo.Add("chdt", chdt);
                termInfo.Add("chdterm", chdterm);
                termInfo.Add("isrc", isrc);
                termInfo.Add("setkill", setKill);
                termInfo.Add("val", valStr);
            }

            return termInfo;
        }

        public String dealWithDomainUpDownRc(Form forms, String names)
        {
            // Reads the DomainUpDown pairs named names + "_rc_1/_rc_2" and the zs and zl pairs.
            // The plain pair gives "a_b" when both sides are non-empty. When all four zs and zl
            // controls are non-empty, the result becomes "zs1_zs2|zl1_zl2" instead. Missing
            // controls read as "", so a form with none of them gives "".
            String termStr = "";
            String dmrc1 = getDomainUpDownVal(forms, names + "_rc_1");
            String dmrc2 = getDomainUpDownVal(forms, names + "_rc_2");

            if (!"".Equals(dmrc1) && !"".Equals(dmrc2))
            {
                termStr = dmrc1 + "_" + dmrc2;
            }

            String dmzsrc1 = getDomainUpDownVal(forms, names + "_zsrc_1");
            String dmzsrc2 = getDomainUpDownVal(forms, names + "_zsrc_2");

            String dmzlrc1 = getDomainUpDownVal(forms, names + "_zlrc_1");
            String dmzlrc2 = getDomainUpDownVal(forms, names + "_zlrc_2");

            if (!"".Equals(dmzsrc1) && !"".Equals(dmzsrc2) && !"".Equals(dmzlrc1) && !"".Equals(dmzlrc2))
            {
                termStr = dmzsrc1 + "_" + dmzsrc2 + "|" + dmzlrc1 + "_" + dmzlrc2;
            }
            return termStr;
        }
        /// <summary>
        /// 处理统一数据
        /// </summary>
        /// <param name="tempTexBox"></param>
        /// <param name="names"></param>
        /// <param name="wfnames"></param>
        /// <returns></returns>
        public String dealWithText(TextBox tempTexBox, String names, String wfnames)
        {
            // Only the TextBox whose name equals names is read; others return "". hezhi and hm_zu
            // keep multi-digit space-separated numbers, so "10 3 10" gives "10,3". Other forms
            // take each digit separately, so "3315" gives "1,3,5".
            String result = "";
            String text = "";

            if (tempTexBox.Name.Equals(names))
            {
                text = tempTexBox.Text;
                if (text != String.Empty)
                {
                    // 处理只能去重复，不用排序的2,3星胆控制

                    if (wfnames.Equals("hezhi") || wfnames.Equals("hm_zu"))
                    {
                        result = dealKgWithVal(text);
                    }
                    else
                    {
                        result = dealWithVal(text);
                    }


                }
            }
            return result;
        }

        /// <summary>
        /// 处理单选状态 
        /// </summary>
        /// <returns></returns>
        public String dealWithRadio(RadioButton rbut, String names)
        {
            // Returns "" when the radio's name differs, so callers can run it on every radio and
            // react only to the one they asked about; otherwise "1" or "0".
            String result = "";

            if (rbut.Name.Equals(names))
            {
                if (rbut.Checked == true)
                {
                    result = "1";
                }
                else
                {
                    result = "0";
                }
            }
            return result;
        }

        /// <summary>
        /// 处理多选复选框状态
        /// </summary>
        /// <returns></returns>
        public String dealWithCheckBox(CheckBox chkbox, String names)
        {
            // Same convention as dealWithRadio: "" for any other box, and "1" or "0" for the named
            // one.
            String result = "";
            if (chkbox.Name.Equals(names))
            {
                if (chkbox.Checked == true)
                {
                    result = "1";
                }
                else
                {
                    result = "0";
                }
            }
            return result;
        }

        /// <summary>
        /// 处理多选复选框值
        /// </summary>
        /// <returns></returns>
        public String dealWithValCheckBox(CheckBox chkbox)
        {
            // An unchecked box gives "", which dealWithShapePanel skips. A name without "_" gives
            // the whole name.
            String result = "";

            if (chkbox.Checked == true)
            {
                String[] tops = chkbox.Name.Split('_');

                result = tops[tops.Length - 1];
            }
            return result;
        }

        /// <summary>
        /// 获取容错数据
        /// </summary>
        /// <param name="forms"></param>
        /// <returns></returns>
        public String[] geTrc(Form forms)
        {
            // Reads t_rc_1 and t_rc_2 as numbers, using 0 when a combo is missing, so result[0] is
            // always "a_b", such as "0_0". result[1] is "T" when t_rc is checked, otherwise "F"
            // when f_rc is checked, otherwise "".
            String[] result = new String[2];
            int t_rc1 = hqComboBox(forms, "t_rc_1").Length > 0 ? int.Parse(hqComboBox(forms, "t_rc_1")) : 0;
            int t_rc2 = hqComboBox(forms, "t_rc_2").Length > 0 ? int.Parse(hqComboBox(forms, "t_rc_2")) : 0;
            //  决定任选后面是否有+
            String tf = "";

            bool flag = hqRadioButton(forms, "t_rc");
            bool unuserd = hqRadioButton(forms, "f_rc");

            if (flag == true)
            {
                tf = "T";
            }
            else if (unuserd == true)
            {
                tf = "F";
            }
            result[0] = t_rc1.ToString() + "_" + t_rc2.ToString();
            result[1] = tf;
            return result;

        }

        /// <summary>
        /// Same T/F/"" rule as geTrc, without the combo values; dealWithDataGv uses it as each
        /// group's rctype.
        /// </summary>
        public String judegRcTF(Form forms)
        {
            //  决定任选后面是否有+
            String tf = "";

            bool flag = hqRadioButton(forms, "t_rc");
            bool unuserd = hqRadioButton(forms, "f_rc");

            if (flag == true)
            {
                tf = "T";
            }
            else if (unuserd == true)
            {
                tf = "F";
            }
            return tf;
        }
        /// <summary>
        /// 获取类型及容错：is_g is_d，zs_rc_1 zs_rc_2，zl_rc_1 zl_rc_2
        /// </summary>
        /// <param name="forms"></param>
        /// <returns></returns>
        public String[] getsObjRc(Form forms)
        {
            // Returns [type, "zs1_zs2", "zl1_zl2"], with 0 for missing combos. An is_d check takes
            // precedence over is_g, and with neither checked the type is "".
            String[] result = new String[3];
            int objZsRc1 = hqComboBox(forms, "zs_rc_1").Length > 0 ? int.Parse(hqComboBox(forms, "zs_rc_1")) : 0;
            int objZsRc2 = hqComboBox(forms, "zs_rc_2").Length > 0 ? int.Parse(hqComboBox(forms, "zs_rc_2")) : 0;
            int objZlRc1 = hqComboBox(forms, "zl_rc_1").Length > 0 ? int.Parse(hqComboBox(forms, "zl_rc_1")) : 0;
            int objZlRc2 = hqComboBox(forms, "zl_rc_2").Length > 0 ? int.Parse(hqComboBox(forms, "zl_rc_2")) : 0;
            String type = "";
            bool dTypeFlag = hqRadioButton(forms, "is_d");
            bool gTypeFlag = hqRadioButton(forms, "is_g");
            if (dTypeFlag == true)
            {
                type = "D";
            }
            else if (gTypeFlag == true)
            {
                type = "G";
            }


            result[0] = type;
            result[1] = objZsRc1.ToString() + "_" + objZsRc2.ToString();
            result[2] = objZlRc1.ToString() + "_" + objZlRc2.ToString();
            return result;
        }


        /// <summary>
        /// 处理只能去重复，不用排序的2,3星胆控制
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public String dealKgWithVal(string val)
        {
            // Splits on single spaces, skips blank tokens and anything judegIsNum rejects, and
            // drops duplicates. The default string sort then gives "12 3 12 x" as "12,3", since
            // "12" sorts before "3" as text.
            String result = "";
            List<String> valList = new List<string>();
            String tempstr = "";

            if (val != String.Empty)
            {
                String[] valarray = val.Split(' ');
                for (int i = 0; i < valarray.Length; i++)
                {

                    if (valarray[i].Trim().Length > 0)
                    {
                        if (judegIsNum(valarray[i]))
                        {
                            tempstr = valarray[i];
                            if (!valList.Contains(tempstr))
                            {
                                valList.Add(tempstr);
                            }

                        }
                    }
                }
                valList.Sort();
                result = String.Join(",", valList);
            }

            return result;
        }

        /// <summary>
        /// 去重复、排序、格式化
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public String dealWithVal(string val)
        {
            // Takes each character that parses as a digit, drops duplicates and sorts numerically;
            // for example "9a3 39" gives "3,9". Spaces and letters fail judegIsNum and are
            // skipped.
            String result = "";
            List<int> valList = new List<int>();
            int tempstr = 0;
            if (val != String.Empty)
            {
                for (int i = 0; i < val.Length; i++)
                {

                    if (judegIsNum(val.Substring(i, 1)))
                    {
                        tempstr = int.Parse(val.Substring(i, 1));

                        if (valList.IndexOf(tempstr) < 0)
                        {
                            valList.Add(tempstr);
                        }
                    }

                }
                valList.Sort();
                result = String.Join(",", valList);
            }
            return result;
        }
        /// <summary>
        /// list转换为json
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public String ListToJson(List<Dictionary<String, String>> list)
        {
            // Returns "" for an empty list rather than "[]". Readers test Length > 0 before
            // parsing, so an empty collection round-trips as "not present".
            String jsonDataStr = "";

            if (list.Count > 0)
            {
                jsonDataStr = JsonConvert.SerializeObject(list);

            }
            return jsonDataStr;
        }

        /// <summary>
        /// Dictionary overload with the same "" for empty. Most settings values are produced by it,
        /// so the stored JSON objects are flat maps of string to string.
        /// </summary>
        public String ListToJson(Dictionary<String, String> list)
        {
            String jsonDataStr = "";

            if (list.Count > 0)
            {

                jsonDataStr = JsonConvert.SerializeObject(list);

            }
            return jsonDataStr;
        }


        /// <summary>
        /// An empty text gives an empty dictionary instead of a parse attempt. A non-empty text
        /// must be a JSON object whose values read as strings, which is why nested data is stored
        /// as JSON text.
        /// </summary>
        public Dictionary<String, String> jsonToList(String text)
        {
            Dictionary<String, String> jsonData = new Dictionary<string, string>();

            if (text.Length > 0)
            {

                jsonData = JsonConvert.DeserializeObject<Dictionary<String, String>>(text);
            }

            return jsonData;
        }

        /// <summary>
        /// Same "" rule for arrays of term objects. This is the parser for every "condition"
        /// string.
        /// </summary>
        public List<Dictionary<String, String>> jsonToListd(String text)
        {
            List<Dictionary<String, String>> jsonData = new List<Dictionary<String, String>>();

            if (text.Length > 0)
            {

                jsonData = JsonConvert.DeserializeObject<List<Dictionary<String, String>>>(text);
            }

            return jsonData;
        }
        /// <summary>
        /// Behaves like the dictionary ListToJson; the request builders use it.
        /// </summary>
        public String ObjToJson(Dictionary<String, String> list)
        {
            String jsonDataStr = "";

            if (list.Count > 0)
            {

                jsonDataStr = JsonConvert.SerializeObject(list);

            }
            return jsonDataStr;
        }

        /// <summary>
        /// 模拟POST请求网站
        /// </summary>
        /// <param name="Url"></param>
        /// <param name="postDataStr"></param>
        /// <returns></returns>
        public String HttpPost(String Url, String postDataStr)
        {
            // Sends a URL-encoded-form POST and returns the response body as text. ContentLength
            // is the character count, which matches the bytes written because the writer below
            // uses ASCII encoding, one byte per character.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(Url);
            request.Method = "POST";
            request.ContentType = "application/x-www-form-urlencoded";
            request.ContentLength = postDataStr.Length;
            StreamWriter writer = new StreamWriter(request.GetRequestStream(), Encoding.ASCII);
            writer.Write(postDataStr);
            writer.Flush();
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            // When the response reports no content encoding, the body is read as UTF-8.
            string encoding = response.ContentEncoding;
            if (encoding == null || encoding.Length < 1)
            {
                encoding = "UTF-8"; //默认编码  
            }
            StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.GetEncoding(encoding));
            String retString = reader.ReadToEnd();
            return retString;
        }

        /// <summary>
        /// 创建combox
        /// </summary>
        /// <param name="forms"></param>
        public void creatCombox(Form forms)
        {
            // Fills the 0-100 combos. t_rc_1 and t_rc_2 are filled on every form except one named
            // "result", the jj_ combos only on "jiaojitool", and the zs and zl combos on all
            // forms. Names a form lacks are skipped inside loadComboxInfo.
            if (!forms.Name.Equals("result"))
            {
                //t_rc_1  t_rc_2  容错的下拉
                creatComboxData(forms, "t_rc_1");
                creatComboxData(forms, "t_rc_2");
            }
            if (forms.Name.Equals("jiaojitool"))
            {
                creatComboxData(forms, "jj_zsrc_1");
                creatComboxData(forms, "jj_zsrc_2");
                creatComboxData(forms, "jj_zlrc_1");
                creatComboxData(forms, "jj_zlrc_2");
            }

            // zs_rc_1 zs_rc_2 

            creatComboxData(forms, "zs_rc_1");
            creatComboxData(forms, "zs_rc_2");
            // zl_rc_1 zl_rc_2 

            creatComboxData(forms, "zl_rc_1");
            creatComboxData(forms, "zl_rc_2");
        }

        /// <summary>
        ///创建combox数据
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        public void creatComboxData(Form forms, String names)
        {
            try
            {
                // Builds 101 items, 0 to 100, with Key equal to Value, so a combo's position
                // equals its number. fuzhiComboBox and the loaders depend on this when they
                // restore a saved number as SelectedIndex.
                List<KeyValuePair<int, int>> listItemTrc = new List<KeyValuePair<int, int>>();
                for (int i = 0; i <= 100; i++)
                {
                    listItemTrc.Add(new KeyValuePair<int, int>(i, i));
                }
                loadComboxInfo(forms, names, listItemTrc);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        /// <summary>
        /// 选择所有
        /// </summary>
        /// <param name="panel"></param>
        public void selectAll(Panel panel)
        {
            // Checks every CheckBox directly in the panel except the one named after the second
            // part of the panel name plus "_r"; for example panel "p_jo" leaves "jo_r" as it is.
            string pname = panel.Name;
            String[] pnameArr = pname.Split('_');

            foreach (Control conCell in panel.Controls)
            {
                if (conCell is System.Windows.Forms.CheckBox)
                {
                    System.Windows.Forms.CheckBox checkObject = (System.Windows.Forms.CheckBox)conCell;

                    String isrcname = pnameArr[1] + "_r";

                    if (!checkObject.Name.Equals(isrcname))
                    {
                        checkObject.Checked = true;
                    }

                }
            }
        }

        /// <summary>
        /// 选择反选
        /// </summary>
        /// <param name="panel"></param>
        public void selectFan(Panel panel)
        {
            // Toggles each direct CheckBox with the same "_r" exemption as selectAll.
            string pname = panel.Name;
            String[] pnameArr = pname.Split('_');
            foreach (Control conCell in panel.Controls)
            {
                if (conCell is System.Windows.Forms.CheckBox)
                {
                    System.Windows.Forms.CheckBox checkObject = (System.Windows.Forms.CheckBox)conCell;
                    String isrcname = pnameArr[1] + "_r";

                    if (!checkObject.Name.Equals(isrcname))
                    {
                        if (checkObject.Checked == true)
                        {
                            checkObject.Checked = false;
                        }
                        else
                        {
                            checkObject.Checked = true;
                        }
                    }

                }
            }
        }

        /// <summary>
        /// 屏幕居中
        /// </summary>
        /// <param name="form"></param>
        public void SetMid(Form form)
        {
            // Centres the form using the width and height of the screen that holds it.
            // BoundsSpecified.Location means only the position changes and the size arguments are
            // ignored.
            form.SetBounds(Screen.GetBounds(form).Width / 2 - form.Width / 2, Screen.GetBounds(form).Height / 2 - form.Height / 2, form.Width, form.Height, BoundsSpecified.Location);
        }

        public void dataGridViewJumpUrl(Form forms, String names)
        {

            // Works on the parent form. The panel name is "p_" plus the display name from
            // getFormName, and an unknown key gives just "p_", which usually matches nothing.
            Form pform = forms.ParentForm;

            String fname = getFormName(names);
            jumpUrl(pform, ref entitys.fatherForm, fname);

            dealWithMrSelColor(pform, "p_" + fname);

        }

        public void jumpUrl(Form forms, ref Form pforms, String names)
        {
        }


        public void openForm(Form b, Form forms, ref Form pforms, String names)
        {
            // Embeds form b into panel p_content of forms and records it in pforms. TopLevel must
            // be false before Controls.Add, because WinForms refuses to add a top-level form as a
            // child control. The panel must exist or [0] throws.
            Control a = forms.Controls.Find("p_content", true)[0];

            Panel c = (Panel)a;
            b.Dock = DockStyle.Fill;
            b.FormBorderStyle = FormBorderStyle.None;
            b.TopLevel = false;
            c.Controls.Clear();
            c.Controls.Add(b);
            pforms = b;
            b.Show();
        }


        public void createFile(String fileName)
        {
            // Creates an empty file only when none exists; existing content is never touched. The
            // directory must already exist, which readFilterData ensures with checkDir.
            if (!File.Exists(@fileName))
            {
                //创建一个FileStream对象  ,文件不存在，创建新的

                FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write);

                //创建一个StreamWriter流，将fs做为参数传进去  

                StreamWriter fp = new StreamWriter(fs);

                fp.Close();

                fs.Close();

            }
        }

        /// <summary>
        /// 创建目录
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        public bool checkDir(string url)
        {
            // Any failure returns false instead of throwing; readFilterData ignores the result.
            try
            {
                if (!Directory.Exists(url))
                    Directory.CreateDirectory(url);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 保存数据过滤数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="pform"></param>
        /// <param name="name"></param>
        public void obtainSaveData(Form form, Form pform, String name)
        {
            try
            {
                // Saves one form into the settings file under its key, together with type, zs_rc
                // and zl_rc from pform and is_bun and zszlfk from form. The whole file is read,
                // merged and rewritten, so keys for other forms survive.
                entitys entity = new entitys();
                String rootUrl = entity.rootUrl;
                String pUrl = entity.rootUrl + "/config/" + entity.filterText;

                Dictionary<String, String> fdata = new Dictionary<string, string>();
                Dictionary<String, String> termData = new Dictionary<string, string>();
                String resultData = "";

                String[] namesArray = name.Split('_');
                //number_number
                String stName = name;

                String bitsNum = entitys.bits;
                // 当处理3星时，以下参数还存在2,4,5,45

                if (!bitsNum.Equals("3") && ("2,4,5,45").Contains(namesArray[namesArray.Length - 1]))
                {

                    stName = "";
                    for (int i = 0; i < namesArray.Length - 1; i++)
                    {

                        if (i == namesArray.Length - 2)
                        {
                            stName += namesArray[i];
                        }
                        else
                        {

                            stName += namesArray[i] + "_";
                        }
                    }

                }
                // Tool names contain no "_", so name and stName are equal for them. "result" is
                // handled here and never reaches obtainFilterData.
                if (name.Equals("jihetool") || name.Equals("sortstool") || name.Equals("jiaojitool")
                    || name.Equals("result"))
                {
                    resultData = obtainToolData(form, stName);
                }
                else if (!stName.Equals("result"))
                {
                    termData = obtainFilterData(form, stName);
                    resultData = ListToJson(termData);
                }
                // 创建目录

                createFile(pUrl);
                // createFile makes sure the file exists before it is read; an empty file starts a
                // new dictionary.
                String filterData = System.IO.File.ReadAllText(pUrl);

                        //取值
                String[] rcArry = getsObjRc(pform);
                String bun = getFormControlsVal(form, "is_bun");
                String zszlfk = getFormControlsVal(form, "zszlfk");

                if (filterData.Length > 0)
                {
                    fdata = jsonToList(filterData);
                }
                
                // Each key is inserted when absent and replaced when present.
                if (fdata.ContainsKey(stName))
                {
                    fdata[stName] = resultData;
                }
                else
                {
                    fdata.Add(stName, resultData);
                }



                if (fdata.ContainsKey("type"))
                {
                    fdata["type"] = rcArry[0];
                }
                else
                {
                    fdata.Add("type", rcArry[0]);
                }

                if (fdata.ContainsKey("zs_rc"))
                {
                    fdata["zs_rc"] = rcArry[1];
                }
                else
                {
                    fdata.Add("zs_rc", rcArry[1]);
                }

                if (fdata.ContainsKey("zl_rc"))
                {
                    fdata["zl_rc"] = rcArry[2];
                }
                else
                {
                    fdata.Add("zl_rc", rcArry[2]);
                }

                if (fdata.ContainsKey("is_bun"))
                {
                    fdata["is_bun"] = bun;
                }
                else
                {
                    fdata.Add("is_bun", bun);
                }

                if (fdata.ContainsKey("zszlfk"))
                {
                    fdata["zszlfk"] = zszlfk;
                }
                else
                {
                    fdata.Add("zszlfk", zszlfk);
                }


                // The merged map is written as UTF-8 JSON; ListToJson would give "" only for an
                // empty map, which cannot happen here.
                String json = ListToJson(fdata);

                System.IO.File.WriteAllText(pUrl, json, System.Text.Encoding.UTF8);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// 保存缓存数据
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="val"></param>
        public void saveCacheData(String fileName, String val)
        {

            // Replaces the whole file content with val, so passing "" wipes every key;
            // clearDataInfo uses it that way. An empty fileName does nothing.
            if (fileName.Length > 0)
            {

                String pUrl = fileName;

                // 创建目录

                createFile(pUrl);
                System.IO.File.WriteAllText(pUrl, val, System.Text.Encoding.UTF8);

            }

        }

        /// <summary>
        /// 保存统计数据
        /// </summary>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void saveFilterData(String names, String val)
        {
            // Inserts or replaces one key in the settings file and keeps the others. This method
            // does not create the directory, so in getsFilterDala the earlier readFilterData calls
            // are what make the config folder exist.
            entitys entity = new entitys();
            String rootUrl = entity.rootUrl;

            String pUrl = entity.rootUrl + "/config/" + entity.filterText;
            Dictionary<String, String> fdata = new Dictionary<string, string>();

            createFile(pUrl);
            string filterData = System.IO.File.ReadAllText(pUrl);
            if (filterData.Length > 0)
            {
                fdata = jsonToList(filterData);
            }
            if (fdata.ContainsKey(names))
            {
                fdata[names] = val;
            }
            else
            {
                fdata.Add(names, val);
            }


            String json = ListToJson(fdata);

            System.IO.File.WriteAllText(pUrl, json, System.Text.Encoding.UTF8);

        }


        /// <summary>
        /// 读取数据
        /// </summary>
        /// <param name="names"></param>
        public String readFilterData(String names)
        {
            // Makes sure the config folder and file exist, then parses the whole file on every
            // call. A missing key and a stored "" both return "", so callers test Length to mean
            // "saved or not".
            String result = "";
            entitys entity = new entitys();
            String rootUrl = entity.rootUrl + "/config/";
            String pUrl = entity.rootUrl + "/config/" + entity.filterText;
            Dictionary<String, String> fdata = new Dictionary<string, string>();
            checkDir(rootUrl);
            createFile(pUrl);
            string filterData = System.IO.File.ReadAllText(pUrl);
            if (filterData.Length > 0)
            {
                fdata = jsonToList(filterData);
            }
            if (fdata.ContainsKey(names))
            {
                result = fdata[names];
            }

            return result;
        }


        /// <summary>
        /// 复制ComboBox
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void fuzhiComboBox(Form forms, String names, int val)
        {
            // An empty name or a missing control does nothing. The control must be a ComboBox, and
            // val must be a valid position or setting SelectedIndex throws.
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.ComboBox)myControl).SelectedIndex = val;


                }

            }
        }

        /// <summary>
        ///获取ComboBox选中值
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        public String hqComboBox(Form forms, String names)
        {
            // Returns SelectedValue as text. The ComboBox must have been bound with
            // loadComboxInfo; an unbound combo has no SelectedValue to convert.
            String result = "";
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    result = ((System.Windows.Forms.ComboBox)myControl).SelectedValue.ToString();

                }

            }
            return result;
        }
        /// <summary>
        /// Same lookup as hqComboBox; hmAddGvData uses this variant for the out-count combo.
        /// </summary>
        public String hqComboBox_s(Form forms, String names)
        {
            String result = "";
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    result = ((System.Windows.Forms.ComboBox)myControl).SelectedValue.ToString();

                }

            }
            return result;
        }

        /// <summary>
        /// Selects by value, for combos bound to string pairs through the String overloads of
        /// loadComboxInfo.
        /// </summary>
        public void fzComboBox_s(Form forms, String names, String val)
        {
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.ComboBox)myControl).SelectedValue = val;
                }

            }

        }

        /// <summary>
        /// 加载ComboBox数据
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="listItem"></param>
        public void loadComboxInfo(Form forms, String names, List<KeyValuePair<int, int>> listItem)
        {
            // Binds a list of pairs, showing Key and returning Value, and selects the first item.
            // The list must not be empty, because SelectedIndex = 0 needs an item.
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.ComboBox)myControl).DataSource = listItem;
                    ((System.Windows.Forms.ComboBox)myControl).DisplayMember = "Key";
                    ((System.Windows.Forms.ComboBox)myControl).ValueMember = "Value";
                    ((System.Windows.Forms.ComboBox)myControl).SelectedIndex = 0;
                }

            }

        }

        /// <summary>
        /// String-pair overload with the same binding and first-item selection.
        /// </summary>
        public void loadComboxInfo(Form forms, String names, List<KeyValuePair<String, String>> listItem)
        {
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.ComboBox)myControl).DataSource = listItem;
                    ((System.Windows.Forms.ComboBox)myControl).DisplayMember = "Key";
                    ((System.Windows.Forms.ComboBox)myControl).ValueMember = "Value";
                    ((System.Windows.Forms.ComboBox)myControl).SelectedIndex = 0;
                }

            }

        }

        /// <summary>
        /// Selects the first item, then tries to select mrVal by value.
        /// </summary>
        public void loadComboxInfo(Form forms, String names, List<KeyValuePair<String, String>> listItem, String mrVal)
        {
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.ComboBox)myControl).DataSource = listItem;
                    ((System.Windows.Forms.ComboBox)myControl).DisplayMember = "Key";
                    ((System.Windows.Forms.ComboBox)myControl).ValueMember = "Value";
                    ((System.Windows.Forms.ComboBox)myControl).SelectedIndex = 0; 
                    ((System.Windows.Forms.ComboBox)myControl).SelectedValue = mrVal;
                }

            }
        }
        /// <summary>
        /// 加载DomainUpDown
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void loadDomainUpDownInfo(Form forms, String names, String[] val, int selVal)
        {
            // Appends the items without clearing existing ones, so calling it twice lists them
            // twice. selVal must be a valid index in the final list. An empty val does nothing.
            if (names != String.Empty && val.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    for (int i = 0; i < val.Length; i++)
                    {
                        ((System.Windows.Forms.DomainUpDown)myControl).Items.Add(val[i]);
                    }

                    ((System.Windows.Forms.DomainUpDown)myControl).SelectedIndex = selVal;
                }

            }

        }


        /// <summary>
        /// 获取DomainUpDown值
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        public String getDomainUpDownVal(Form forms, String names)
        {
            // Returns the DomainUpDown's Text, or "" when the control is missing;
            // dealWithDomainUpDownRc relies on "" to mean "not present".
            String result = "";
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];

                    result = ((System.Windows.Forms.DomainUpDown)myControl).Text;


                }

            }
            return result;
        }

        /// <summary>
        /// 设置DomainUpDown值
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public String setDomainUpDownVal(Form forms, String names, String val)
        {
            // Sets the DomainUpDown's Text directly, so values outside its item list are accepted
            // as typed text. It returns "" in every case.
            String result = "";
            if (names != String.Empty)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];

                    ((System.Windows.Forms.DomainUpDown)myControl).Text = val;


                }

            }
            return result;
        }


        /// <summary>
        /// 复制TextBox
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void fuzhiTextBox(Form forms, String names, String val)
        {
            // Does nothing for an empty name or a missing control; the control must be a TextBox.
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.TextBox)myControl).Text = val;
                }

            }

        }


        /// <summary>
        /// 获取 TextBox
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <returns></returns>
        public String hqTextBox(Form forms, String names)
        {
            // Returns the TextBox text trimmed at both ends, or "" when the control is missing.
            String result = "";
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    result = ((System.Windows.Forms.TextBox)myControl).Text.Trim().Replace("/n/r", "");

                }

            }
            return result;
        }

        /// <summary>
        /// 选中CheckBox
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="iTrue"></param>
        public void fuzhiCheckBox(Form forms, String names, String iTrue)
        {

            // Only "1" checks the box; any other value, including "" and "True", unchecks it.
            bool flag = false;
            if (iTrue.Equals("1"))
            {
                flag = true;
            }
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.CheckBox)myControl).Checked = flag;
                }

            }

        }

        /// <summary>
        ///获取CheckBox
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        public bool hqCheckBox(Form forms, String names)
        {
            // A missing control reads as unchecked, so optional flags default to off.
            bool flag = false;

            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    flag = ((System.Windows.Forms.CheckBox)myControl).Checked;
                }

            }
            return flag;
        }

        /// <summary>
        /// 选中RadioButton
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        public void fuzhiRadioButton(Form forms, String names)
        {
            // Can only check a radio. Unchecking happens through WinForms, which clears the other
            // auto-check radios in the same container.
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    ((System.Windows.Forms.RadioButton)myControl).Checked = true;
                }

            }

        }

        /// <summary>
        /// 获取RadioButton
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <returns></returns>
        public bool hqRadioButton(Form forms, String names)
        {
            // A missing radio reads as unchecked.
            bool flag = false;
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];
                    flag = ((System.Windows.Forms.RadioButton)myControl).Checked;

                }

            }
            return flag;
        }

        public String getListBox(Form forms, String names)
        {
            // Returns the non-blank items joined by spaces. Rows that already hold several
            // space-joined values, as from zszlfkFilterData, flatten into one list, and its ""
            // separator rows are dropped.
            List<String> result = new List<String>();
            if (names.Length > 0)
            {
                if (forms.Controls.Find(names, true).Count() > 0)
                {
                    Control myControl = forms.Controls.Find(names, true)[0];

                    var listBoxObject = ((System.Windows.Forms.ListBox)myControl);
                    for (int i = 0; i < listBoxObject.Items.Count; i++)
                    {
                        if (listBoxObject.Items[i].ToString().Trim().Length > 0)
                        {
                            result.Add(listBoxObject.Items[i].ToString());
                        }
                    }

                }

            }
            return String.Join(" ", result);
        }
        /// <summary>
        /// 隐藏控件
        /// </summary>
        /// <param name="form"></param>
        /// <param name="name"></param>
        public void hideControls(Form form, String name)
        {
            // Hides only the first control found with that name; an empty or unknown name does
            // nothing.
            if (name.Length > 0)
            {
                if (form.Controls.Find(name, true).Count() > 0)
                {
                    form.Controls.Find(name, true)[0].Hide();
                }

            }

        }
        
        
        /// <summary>
        /// 数据列表赋值
        /// </summary>
        /// <param name="forms"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        /// <param name="n"></param>
        public void filterData(Form forms, String names, String[] val, int n)
        {
            // Follows each item with a space, and after every n-th item adds a line break. For
            // example ["a","b","c"] with n = 2 gives "a b \r\nc ". With n <= 0 there are no
            // breaks, and an empty array gives "", which clears the target.
            String addStr = "";

            List<String> result = new List<String>();
            if (val.Length != 0)
            {

                for (int i = 0; i < val.Length; i++)
                {
                    addStr = addStr + val[i] + " ";
                    if (n > 0)
                    {
                        if ((i + 1) % n == 0)
                        {
                            addStr = addStr + "\r\n";
                        }
                    }

                }

            }

            setFormControlsVal(forms, names, addStr);


        }

        public void zszlfkFilterData(Form forms, String names, String[] val, int n)
        { 
            
            // Groups the values by how many distinct characters each has (1, 2 or 3). Values with
            // any other count are dropped. Each group is cut into rows of n joined by spaces, and
            // the groups are separated by "" rows. A ListBox with this name must exist, or [0]
            // throws.
            Control cc = forms.Controls.Find(names, true)[0];
            var listBoxObject = ((System.Windows.Forms.ListBox)cc);
            List<String> result = new List<String>();
            List<String> templist = new List<String>();
            List<String> tempList1 = new List<String>();
            List<String> tempList2 = new List<String>();
            List<String> tempList3 = new List<String>();

            if (val.Length != 0)
            {

                for (int i = 0; i < val.Length; i++)
                {
                    if (arrayListNum(val[i]) == 1)
                    {
                        tempList1.Add(val[i]);
                    }
                    else if(arrayListNum(val[i]) == 2)
                    {
                        tempList2.Add(val[i]);
                    }
                    else if (arrayListNum(val[i]) == 3)
                    {
                        tempList3.Add(val[i]);
                    }
                }
                // For example, with n = 12, ["111","112","123","121"] gives the rows "111", "",
                // "112 121", "", "123". A group whose size is an exact multiple of n ends with one
                // extra "" row from the final join.
                if (tempList1.Count > 0)
                {

                    for (int i = 0; i < tempList1.Count; i++)
                    {
                        templist.Add(tempList1[i]);
                        if (n > 0)
                        {
                            if ((i + 1) % n == 0)
                            {
                                result.Add(String.Join(" ", templist));
                                templist.Clear();
                            }
                        }
                    }
                    result.Add(String.Join(" ", templist));
                    templist.Clear();

                }

                result.Add("");
                 
                if (tempList2.Count > 0)
                {
                    for (int i = 0; i < tempList2.Count; i++)
                    {
                        templist.Add( tempList2[i]);
                        if (n > 0)
                        {
                            if ((i + 1) % n == 0)
                            {
                                result.Add(String.Join(" ", templist));
                                templist.Clear();
                            }
                        }
                    }
                    result.Add(String.Join(" ", templist)); 
                    templist.Clear();
                }
                result.Add("");
                if (tempList3.Count > 0)
                {
                    for (int i = 0; i < tempList3.Count; i++)
                    {
                        templist.Add(tempList3[i]);
                        if (n > 0)
                        {
                            if ((i + 1) % n == 0)
                            {
                                
                                result.Add(String.Join(" ", templist));
                                templist.Clear();
                            }
                        }
                    }
                    result.Add(String.Join(" ", templist));
                    templist.Clear();
                }
                 

            }
            // Assigning a new DataSource replaces any earlier content; an empty val leaves only
            // the two separator rows.
            listBoxObject.DataSource = result;
        }

        /// <summary>
        /// 设置控件值
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        /// <param name="val"></param>
        public void setFormControlsVal(Form form, String names, String val)
        {
            // The length guard matters because Controls.Find rejects an empty key. Callers pass ""
            // from dealWithFilterTermIsrc or dealWithFilterTermSetKill to mean "no control", and
            // this guard turns that into a no-op.
            if (names.Length > 0)
            {
                if (form.Controls.Find(names, true).Count() > 0)
                {
                    Control tmp = form.Controls.Find(names, true)[0];
                    if (tmp is System.Windows.Forms.ComboBox)
                    {
                        // A ComboBox takes val as a position, so it must be an integer string or
                        // int.Parse throws. clearDataControl passes "0" to select the first item.
                        fuzhiComboBox(form, names, int.Parse(val));
                    }
                    else if (tmp is System.Windows.Forms.TextBox)
                    {
                        fuzhiTextBox(form, names, val);
                    }
                    else if (tmp is System.Windows.Forms.CheckBox)
                    {
                        fuzhiCheckBox(form, names, val);
                    }
                    else if (tmp is System.Windows.Forms.RadioButton)
                    {
                        // A RadioButton ignores val and is always checked, so "0" cannot uncheck
                        // it.
                        fuzhiRadioButton(form, names);
                    }
                    else if (tmp is System.Windows.Forms.DomainUpDown)
                    {
                        setDomainUpDownVal(form, names, val);
                    }
                    else if (tmp is System.Windows.Forms.ListBox)
                    {
                        ((System.Windows.Forms.ListBox)tmp).DataSource = val.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                    }
                }


            }

        }


        /// <summary>
        /// 获取控件值
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public String getFormControlsVal(Form form, String names)
        {
            // The reverse of setFormControlsVal. CheckBoxes and RadioButtons give "1" or "0", a
            // ListBox gives its non-blank items joined by spaces, and missing controls or other
            // types give "".
            String result = "";
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                if (tmp is System.Windows.Forms.ComboBox)
                {
                    result = hqComboBox(form, names).ToString();
                }
                else if (tmp is System.Windows.Forms.TextBox)
                {
                    result = hqTextBox(form, names);
                }
                else if (tmp is System.Windows.Forms.CheckBox)
                {
                    if (hqCheckBox(form, names))
                    {
                        result = "1";
                    }
                    else
                    {
                        result = "0";
                    }

                }
                else if (tmp is System.Windows.Forms.RadioButton)
                {
                    if (hqRadioButton(form, names))
                    {
                        result = "1";
                    }
                    else
                    {
                        result = "0";
                    }
                }
                else if (tmp is System.Windows.Forms.DomainUpDown)
                {
                    result = getDomainUpDownVal(form, names);
                }
                else if (tmp is System.Windows.Forms.ListBox)
                {
                    result = getListBox(form, names);
                }





            }
            return result;
        }

        /// <summary>
        /// 获取DataGridView数据并转换为json
        /// </summary>
        /// <param name="form"></param>
        /// <param name="gvnames"></param>
        /// <param name="names"></param>
        /// <returns></returns>
        public String getDealWithDataGridViewData(Form form, String gvnames, String names)
        {
            // Returns "" when the grid is missing or has no usable rows; dealWithDataGv uses that
            // to skip the group.
            String result = "";
            List<Dictionary<String, String>> templist = getDataGridViewData(form, gvnames, names);

            result = ListToJson(templist);

            return result;

        }

        /// <summary>
        /// 处理数据列表数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names">"termName" "text" "d"</param>
        /// <param name="term"></param>
        public void dealWithdDtaGridView(Form form, Dictionary<String, String> term, String names, String area)
        {
            // Appends one filterTerm row for a saved term, skipping terms with an empty val. The
            // term must have val, termtype, chdterm, chdt, setkill and isrc. xuhao is the 1-based
            // row number taken before the add.
            if (form.Controls.Find(names, true).Count() > 0 && term["val"].Length > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int xuhao = dtagridxObject.Rows.Count + 1;
                int count1 = dtagridxObject.Rows.Count;

                String text = term["val"];
                // outnum is shown after "=", so "1,2" with outnum "3" shows "1,2=3". For shape,
                // the text is replaced by the labels from shapeTermDataInfo and outnum is not
                // shown.
                if (term.ContainsKey("outnum"))
                {
                    text = term["val"] + "=" + term["outnum"];
                }
                if (area.Equals("shape"))
                {
                    text = shapeTermDataInfo(term["termtype"], term["val"]);
                }
                dtagridxObject.Rows.Add(1);
                dtagridxObject["xuhao", count1].Value = xuhao;

                dtagridxObject["termName", count1].Value = dealWithResultTerm(term);
                dtagridxObject["text", count1].Value = text;
                // judgeIsDs shows setkill "1" as a cross and anything else as a tick, while
                // judgeIsRc shows isrc "1" as a tick, so the two columns use opposite conventions.
                dtagridxObject["d", count1].Value = judgeIsDs(term["setkill"]);
                dtagridxObject["rc", count1].Value = judgeIsRc(term["isrc"]);
                dtagridxObject["area", count1].Value = area;
            }

        }
        /// <summary>
        /// 处理数据列表数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names">"termName" "text" "d"</param>
        /// <param name="term"></param>
        public void dealWithdDtaGridView(Form form, Hashtable term, String names)
        {
            // Variant for server replies. It has no empty-val skip and no area column, and terms
            // carrying isTrue "0" get the entitys.errorStr background.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int xuhao = dtagridxObject.Rows.Count + 1;
                int count1 = dtagridxObject.Rows.Count;

                String text = (String)term["val"];
                if (term.ContainsKey("outnum"))
                {
                    text = term["val"] + "=" + term["outnum"];
                }
                dtagridxObject.Rows.Add(1);
                dtagridxObject["xuhao", count1].Value = xuhao;

                dtagridxObject["termName", count1].Value = dealWithResultTerm(term);
                dtagridxObject["text", count1].Value = text;
                dtagridxObject["d", count1].Value = judgeIsDs((String)term["setkill"]);
                dtagridxObject["rc", count1].Value = judgeIsRc((String)term["isrc"]);
                if (term.ContainsKey("isTrue") && ((String)term["isTrue"]).Equals("0")) {
                    dtagridxObject.Rows[count1].DefaultCellStyle.BackColor = ColorTranslator.FromHtml(entitys.errorStr);
                    
                }
                // Row 0 is deselected after each add so the grid does not show its default
                // first-row selection as chosen.
                dtagridxObject.Rows[0].Selected = false;  
            }

        }

        public void addDataGridViewOne(Form form, Dictionary<String, String> term, String names)
        {
            // Each key of term is a column name and each value becomes that column's cell in one
            // new row. An empty dictionary adds no row, and a key with no matching column throws.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int count1 = dtagridxObject.Rows.Count;

                if (term.Count > 0)
                {
                    dtagridxObject.Rows.Add(1);

                    foreach (KeyValuePair<String, String> tempdic in term)
                    {
                        dtagridxObject[tempdic.Key, count1].Value = tempdic.Value;
                    }

                }

            }

        }

        public void pasteDtaGridView(Form form, String names, String val, String nums)
        {
            // Adds a row to "gv_" + names with the given text and out count, and its isrc column
            // always set to "True".
            if (form.Controls.Find("gv_" + names, true).Count() > 0)
            {
                Dictionary<String, String> term = new Dictionary<string, string>();

                term.Add(names + "_t", val);
                term.Add(names + "_out", nums);
                term.Add(names + "_r", "True");
                addDataGridViewOne(form, term, "gv_" + names);
            }

        }

        public void delDtaGridView(Form form, String names)
        {
            // Removes every currently selected row of the grid; a missing grid does nothing.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;
                foreach (DataGridViewRow row in dtagridxObject.SelectedRows)
                {
                    dtagridxObject.Rows.Remove(row);
                }
            }
        }

        /// <summary>
        /// 获取选中区域数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public String getSelectDtaGridView(Form form, String names)
        {
            // valStr is reassigned for each selected row, so the result comes from the last row
            // the loop visits. That row's first cell is split on spaces and repeated items are
            // dropped, so "1 2 1" gives "1 2".
            String result = "";
            if (form.Controls.Find(names, true).Count() > 0)
            {

                List<String> templist = new List<string>();
                String valStr = "";
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                foreach (DataGridViewRow row in dtagridxObject.SelectedRows)
                {
                    valStr = row.Cells[0].Value.ToString();
                    valStr = stringDistinct(valStr.Split(' '), " ");

                }
                result = valStr;

            }
            return result;
        }

        /// <summary>
        /// 获取某一列的全部数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public List<String> copyDataGridViewData(Form form, String names, int num)
        {
            // Collects column num of every row as text. Every cell in that column must have a
            // value, or ToString throws.
            List<String> result = new List<string>();
            if (form.Controls.Find(names, true).Count() > 0)
            {
                String valStr = "";
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int rowsNum = dtagridxObject.Rows.Count;
                for (int i = 0; i < rowsNum; i++)
                {

                    result.Add(dtagridxObject.Rows[i].Cells[num].Value.ToString());

                }

            }
            return result;
        }

        /// <summary>
        /// Writes into the current row, the one with the focus cell, not necessarily the selected
        /// rows. The grid must have a current row.
        /// </summary>
        public void updateSelectDtaGridView(Form form, String names, String outnum, int wn)
        {
            if (form.Controls.Find(names, true).Count() > 0)
            {
                String valStr = "";
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                //获取选中的行数
                int selCount = dtagridxObject.CurrentRow.Index;
                dtagridxObject.Rows[selCount].Cells[wn].Value = outnum;

            }
        }

        /// <summary>
        /// 设置所有行rc的值
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public void updateRcGridView(Form form, String names, String rcname, String rc)
        {
            // Sets column rcname + "_r" of every row to rc, normally "True" or "False", the text
            // getDataGridViewData tests.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int rowsNum = dtagridxObject.Rows.Count;
                for (int i = 0; i < rowsNum; i++)
                {

                    dtagridxObject[rcname + "_r", i].Value = rc;

                }

            }
        }

        /// <summary>
        /// 清除数据列表
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        public void clearDtaGridView(Form form, String names)
        {
            // Removes all rows of the named grid; a missing grid does nothing.
            if (form.Controls.Find(names, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(names, true)[0];
                DataGridView dtagridxObject = (System.Windows.Forms.DataGridView)tmp;
                dtagridxObject.Rows.Clear();

            }
        }

        /// <summary>
        /// 获取数据列表的数据
        /// </summary>
        /// <param name="form"></param>
        /// <param name="names"></param>
        /// <returns></returns>
        public List<Dictionary<String, String>> getDataGridViewData(Form form, String gvNames, String names)
        {
            // Turns the rows of grid gvNames into term dictionaries. names such as "lm_0_1" give
            // termtype "lm", chdterm "0" and chdt "1", with chdterm defaulting to "" and chdt to
            // "0".
            List<Dictionary<String, String>> result = new List<Dictionary<string, string>>();
            Dictionary<String, String> termInfo = new Dictionary<string, string>();
            //控制的区域名称
            String termName = "";

            //namges格式lm_0_1类似
            String[] strArr = names.Split('_');
            termName = strArr[0];
            String termIndex = ""; //位置一致，lm_0 是1，lm_1 是2对应dw_0是2
            if (strArr.Length >= 2)
            {
                termIndex = strArr[1];
            }

            String chdIndex = "0"; //碎格式的子位置
            if (strArr.Length >= 3)
            {
                chdIndex = strArr[2];
            }


            if (form.Controls.Find(gvNames, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(gvNames, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int rowsNum = dtagridxObject.Rows.Count;

                String val = "";
                String nums = "";
                String isrc = "0";
                String dkill = "";
                String lmyg = "";
                String isrepeat = "0";
                // The lmyg and isrepeat flags are read once from form-level boxes and copied into
                // every row's term.
                if (hqCheckBox(form, names + "_lmyg"))
                {
                    lmyg = "1";
                }
                if (hqCheckBox(form, names + "_isrepeat"))
                {
                    isrepeat = "1";
                }
                for (int i = 0; i < rowsNum; i++)
                {
                    val = "";
                    nums = "";
                    isrc = "0";
                    // Spaces in the text cell are stored as commas. For example, a row "1 2 3",
                    // out "2", checked becomes {termtype:"lm", chdterm:"0", setkill:"0", chdt:"1",
                    // val:"1,2,3", outnum:"2", isrc:"1"}. fjs_0_0 has no out column and stores no
                    // outnum.
                    val = dtagridxObject[names + "_t", i].Value.ToString().Replace(' ', ',');
                    if (!names.Equals("fjs_0_0"))
                    {
                        nums = dtagridxObject[names + "_out", i].Value.ToString();
                    }

                    // EditedFormattedValue reflects a checkbox edit that is still in progress, so
                    // a click the user has not committed yet still counts when saving.
                    dkill = dtagridxObject[names + "_r", i].EditedFormattedValue.ToString();
                    if (dkill.Equals("True"))
                    {
                        isrc = "1";
                    }


                    // Rows with an empty text cell are skipped.
                    if (val.Length > 0)
                    {
                        termInfo = new Dictionary<string, string>();
                        termInfo.Add("termtype", termName);
                        termInfo.Add("chdterm", termIndex);
                        termInfo.Add("setkill", "0");
                        termInfo.Add("chdt", chdIndex);
                        termInfo.Add("val", val);

                        if (nums.Length > 0)
                        {

                            termInfo.Add("outnum", nums);
                        }

                        if (!"".Equals(lmyg))
                        {
                            termInfo.Add("lmyg", lmyg);
                        }

                        if (form.Controls.Find(names + "_isrepeat", true).Count() > 0)
                        {
                            termInfo.Add("isrepeat", isrepeat);
                        }

                        termInfo.Add("isrc", isrc);
                        result.Add(termInfo);
                    }
                }
            }
            return result;
        }

        public List<Dictionary<String, String>> getJiaoJiToolDataGridViewData(Form form, String gvNames)
        {
            // Reads the fname and dnum columns of each row and skips rows whose fname is empty.
            // Both cells need values or ToString throws.
            List<Dictionary<String, String>> result = new List<Dictionary<string, string>>();
            Dictionary<String, String> termInfo = null;

            if (form.Controls.Find(gvNames, true).Count() > 0)
            {
                Control tmp = form.Controls.Find(gvNames, true)[0];
                var dtagridxObject = (System.Windows.Forms.DataGridView)tmp;

                int rowsNum = dtagridxObject.Rows.Count;

                String fname = "";
                String dnum = "";


                for (int i = 0; i < rowsNum; i++)
                {


                    fname = dtagridxObject["fname", i].Value.ToString();
                    dnum = dtagridxObject["dnum", i].Value.ToString();
                    if (fname.Length > 0)
                    {
                        termInfo = new Dictionary<string, string>();
                        termInfo.Add("fname", fname);
                        termInfo.Add("dnum", dnum);

                        result.Add(termInfo);
                    }
                }
            }

            return result;
        }

        public String judgeIsRc(String rc)
        {
            // "1" gives a tick and any other value, including "", gives a cross.
            String result = "";
            if (rc.Equals("1"))
            {
                result = "√";
            }
            else
            {
                result = "×";
            }
            return result;
        }

        public String judgeIsDs(String ds)
        {
            // The opposite convention to judgeIsRc: "1" gives a cross and anything else a tick.
            String result = "";
            if (ds.Equals("1"))
            {
                result = "×";
            }
            else
            {
                result = "√";
            }
            return result;
        }

        /// <summary>
        /// 处理结果页期数名称
        /// </summary>
        /// <param name="term"></param>
        /// <returns></returns>
        public String dealWithResultTerm(Dictionary<String, String> term)
        {
            String result = "";
            Hashtable termData = termDataInfo();
            // The dictionary must contain termtype, chdterm and chdt; the label comes entirely
            // from judgeTermName.
            String self = judgeTermName(term["termtype"], term["chdterm"],
                term["chdt"]);

            result = self;

            return result;
        }
        public String dealWithResultTerm(Hashtable term)
        {
            String result = "";
            Hashtable termData = termDataInfo();
            // Hashtable overload with the same rule; the three fields must be strings or the casts
            // throw.
            String self = judgeTermName((String)term["termtype"], (String)term["chdterm"],
                (String)term["chdt"]);

            result = self;

            return result;
        }
        public String judgeTermName(String termtype, String chdterm, String chdt)
        {
            // Starts from the termDataInfo label for termtype. An unknown termtype has no entry
            // and ToString on null throws, so every row's termtype must be listed there. Some
            // types then swap in a more specific fixed label chosen by chdterm and chdt.
            String result = "";
            Hashtable termData = termDataInfo();
            result = termData[termtype].ToString();

            // For dw, chdterm "0" keeps the base label, and "1", "2", "3", "12", "13" and "23" add
            // a fixed suffix; other values keep the base.
            if (termtype.Equals("dw"))
            {

                if (chdterm.Equals("0"))
                {


                }
                else if (chdterm.Equals("1"))
                {
                    result = (String)(termData[termtype]) + "- 百位";
                }
                else if (chdterm.Equals("2"))
                {
                    result = (String)(termData[termtype]) + "- 十位";
                }
                else if (chdterm.Equals("3"))
                {
                    result = (String)(termData[termtype]) + "-个位";
                }
                else if (chdterm.Equals("12"))
                {
                    result = (String)(termData[termtype]) + "-百十";
                }
                else if (chdterm.Equals("13"))
                {
                    result = (String)(termData[termtype]) + "-百个";
                }
                else if (chdterm.Equals("23"))
                {
                    result = (String)(termData[termtype]) + "-十个";
                }

            }
            else if (termtype.Equals("dx"))
            {
                if (chdterm.Equals("gs"))
                {
                    result = "大数";
                }
            }
            else if (termtype.Equals("jo"))
            {
                if (chdterm.Equals("gs"))
                {
                    result = "质数";
                }
            }
            else if (termtype.Equals("joh"))
            {
                // For these sum types chdterm picks the label, and chdt "w" switches to its
                // alternate wording.
                if (chdterm.Equals("jh"))
                {
                    result = "奇数和";
                    if (chdt.Equals("w"))
                    {
                        result = "奇数合";
                    }
                }
                else if (chdterm.Equals("oh"))
                {
                    result = "偶数和";
                    if (chdt.Equals("w"))
                    {
                        result = "偶数合";
                    }
                }
            }
            else if (termtype.Equals("dxh"))
            {
                if (chdterm.Equals("dh"))
                {
                    result = "大数和";
                    if (chdt.Equals("w"))
                    {
                        result = "大数合";
                    }
                }
                else if (chdterm.Equals("xh"))
                {
                    result = "小数和";
                    if (chdt.Equals("w"))
                    {
                        result = "小数合";
                    }
                }
            }
            else if (termtype.Equals("zhh"))
            {
                if (chdterm.Equals("zh"))
                {
                    result = "质数和";
                    if (chdt.Equals("w"))
                    {
                        result = "质数合";
                    }
                }
                else if (chdterm.Equals("hh"))
                {
                    result = "合数和";
                    if (chdt.Equals("w"))
                    {
                        result = "合数合";
                    }
                }
            }
            else if (termtype.Equals("lmh"))
            {
                // For lmh, chdterm "lmh" or "lmhw" picks the label family and chdt "12", "13" or
                // "23" picks the member; other combinations keep the base label.
                if (chdterm.Equals("lmh"))
                {
                    if (chdt.Equals("12"))
                    {
                        result = "百十和";
                    }
                    else if (chdt.Equals("13"))
                    {
                        result = "百个和";
                    }
                    else if (chdt.Equals("23"))
                    {
                        result = "十个和";
                    }
                }
                else if (chdterm.Equals("lmhw"))
                {
                    if (chdt.Equals("12"))
                    {
                        result = "百十合";
                    }
                    else if (chdt.Equals("13"))
                    {
                        result = "百个合";
                    }
                    else if (chdt.Equals("23"))
                    {
                        result = "十个合";
                    }
                }

            }
            else if (termtype.Equals("lmc"))
            {
                if (chdt.Equals("12"))
                {
                    result = "百十差";
                }
                else if (chdt.Equals("13"))
                {
                    result = "百个差";
                }
                else if (chdt.Equals("23"))
                {
                    result = "十个差";
                }
            }
            else if (termtype.Equals("lmj"))
            {
                if (chdt.Equals("12"))
                {
                    result = "百十积";
                }
                else if (chdt.Equals("13"))
                {
                    result = "百个积";
                }
                else if (chdt.Equals("23"))
                {
                    result = "十个积";
                }
            }
            return result;
        }


        /// <summary>
        /// 条形数据处理
        /// </summary>
        /// <returns></returns>
        public Hashtable termDataInfo()
        {
            // A fixed map from termtype codes to display labels, rebuilt on each call. Some codes
            // share a label, such as dm and dmz or max and dmax.
            Hashtable termDicData = new Hashtable();
            termDicData.Add("dw", "定位");
            termDicData.Add("hz", "和值");
            termDicData.Add("hw", "和尾");
            termDicData.Add("lu", "012路");
            termDicData.Add("dm", "胆码");
            termDicData.Add("dmz", "胆码");
            termDicData.Add("hzw", "和值尾");
            termDicData.Add("kd", "跨度");
            termDicData.Add("max", "最大值");
            termDicData.Add("dmax", "最大值");
            termDicData.Add("min", "最小值");
            termDicData.Add("dmin", "最小值");
            termDicData.Add("mid", "中间值");
            termDicData.Add("dmid", "中间值");
            termDicData.Add("dzx", "大中小");
            termDicData.Add("dx", "大小");
            termDicData.Add("wjh", "位积和");
            termDicData.Add("fwjh", "反位积合");
            termDicData.Add("lmh", "两码和");
            termDicData.Add("lmc", "两码差");
            termDicData.Add("jo", "奇偶");
            termDicData.Add("zh", "质合");
            termDicData.Add("hkh", "合夸合");
            termDicData.Add("hkc", "合夸差");
            termDicData.Add("hb", "合变");
            termDicData.Add("cb", "差变");
            termDicData.Add("lmj", "两码积");
            termDicData.Add("lmhc", "两码合差");
            termDicData.Add("joh", "奇偶和");
            termDicData.Add("dxh", "大数和");
            termDicData.Add("zhh", "质合和");
            termDicData.Add("dxlu", "直选012路");
            termDicData.Add("zxlu", "组选012路");
            termDicData.Add("aotu", "形态2");
            termDicData.Add("yinyang", "阴阳");
            termDicData.Add("quzhi", "曲直");
            termDicData.Add("dzh", "形态1");
            termDicData.Add("dz", "段组");
            termDicData.Add("fjs", "分解式");
           
            termDicData.Add("jihetool", "集合工具");
            return termDicData;
        }

        public String shapeTermDataInfo(String term, String val)
        {
            // Turns stored shape codes into labels. For dx, jo, zh, yinyang, quzhi and dzx each
            // character of a comma item is mapped and the labels joined, so dx "10" gives two
            // labels. For other types the whole item is looked up, as with dzh "lhsz". Unknown
            // codes leave "" in place, and types with no table return val unchanged.
            String resultVal = "";
            String termVal = "dx,jo,zh,yinyang,quzhi,dzx";
            if (val != "")
            {
                Hashtable termData = shapeTerm(term);
                String item = "";
                String itemValStr = "";
                List<String> seplist = new List<string>();
                if (termData.Count > 0)
                {
                    String[] eachVal = val.Split(',');
                    foreach (String cell in eachVal)
                    {
                        itemValStr = "";
                        if (termVal.Contains(term))
                        {
                            for (int i = 0; i < cell.Length; i++)
                            {
                                item = cell.Substring(i, 1);
                                if (termData.ContainsKey(item))
                                {
                                    itemValStr = itemValStr + termData[item];
                                }
                            }
                        }
                        else
                        {
                            if (termData.ContainsKey(cell))
                            {
                                itemValStr = itemValStr + termData[cell];
                            }
                        }
                        seplist.Add(itemValStr);
                    }
                    resultVal = string.Join(",", seplist);
                }
                else
                {
                    resultVal = val;
                }
            }

            return resultVal;

        }
        public Hashtable shapeTerm(String term)
        {
            // Code tables for shape display. Binary types use "1" and "0", dzx uses "2", "1" and
            // "0", and dzh and aotu have larger tables; any other term gets an empty table.
            Hashtable termDicData = new Hashtable();

            if (term.Equals("dx"))
            {
                termDicData.Add("1", "大");
                termDicData.Add("0", "小");
            }
            else if (term.Equals("jo"))
            {
                termDicData.Add("1", "奇");
                termDicData.Add("0", "偶");
            }
            else if (term.Equals("zh"))
            {
                termDicData.Add("1", "质");
                termDicData.Add("0", "合");
            }
            else if (term.Equals("yinyang"))
            {
                termDicData.Add("1", "阴");
                termDicData.Add("0", "阳");
            }
            else if (term.Equals("quzhi"))
            {
                termDicData.Add("1", "直");
                termDicData.Add("0", "曲");
            }
            else if (term.Equals("dzx"))
            {
                termDicData.Add("2", "大");
                termDicData.Add("1", "中");
                termDicData.Add("0", "小");
            }
            else if (term.Equals("dzh"))
            {
                termDicData.Add("1", "豹子");
                termDicData.Add("2", "组三");
                termDicData.Add("3", "杂六");
                termDicData.Add("lhsz", "顺子");
                termDicData.Add("lhbs", "半顺");
            }
            else if (term.Equals("aotu"))
            {
                termDicData.Add("1", "平型号");
                termDicData.Add("2", "凸型号");
                termDicData.Add("3", "凹型号");
                termDicData.Add("4", "上山型");
                termDicData.Add("5", "下山型");
            }
            return termDicData;
        }


        public void hmAddGvData(Form forms, String names, String[] tname, String oname)
        {
            // Builds one grid row from several TextBoxes. Each box's characters are de-duplicated
            // and sorted, the results are joined with "*", and the row is added to "gv_" + names.
            // For example, boxes "31" and "" give "13*0123456789", because a blank box counts as
            // every digit except in dw_0_lm.
            String hmText = "";
            String tempVal = "";
            List<string> resultVal = new List<string>();

            for (int i = 0; i < tname.Length; i++)
            {
                tempVal = hqTextBox(forms, tname[i]);
                //去重复排序
                tempVal = dealWitRepeathStrSortVal(tempVal, "");
                tempVal = tempVal.Trim();
                if (!names.Equals("dw_0_lm"))
                {
                    if (tempVal.Length == 0)
                    {
                        tempVal = "0123456789";
                    }
                }

                if (tempVal.Length > 0)
                {
                    //排序
                    if (names.Equals("dw_0_lm") || names.IndexOf("dm_dmz") > -1 || names.IndexOf("lmjw") > -1)
                    {
                        // For dw_0_lm and names containing dm_dmz or lmjw, each space-separated
                        // chunk is also sorted and repeated chunks are dropped.
                        tempVal = dwStrSortVal(tempVal, ' ');
                    }
                    resultVal.Add(tempVal);
                }
            }
            if (resultVal.Count > 0)
            {
                hmText = String.Join("*", resultVal);
            }
            // The out count is the selected value of the oname combo, or "" when that combo is
            // missing. fjs_0_0 stores no out column.
            String text = hqComboBox_s(forms, oname);
            Dictionary<String, String> term = new Dictionary<string, string>();
            if (hmText.Length > 0)
            {

                term.Add(names + "_t", hmText);
                if (!names.Equals("fjs_0_0"))
                {
                    term.Add(names + "_out", text);
                }

                term.Add(names + "_r", "True");

                addDataGridViewOne(forms, term, "gv_" + names);
            }
        }

        public String dwStrSortVal(string val, char fg)
        {
            // Sorts the characters inside each fg-separated chunk and drops repeated chunks, so
            // "21 12 3" gives "12 3". An empty val gives "".
            String result = "";
            List<String> dataArray = new List<string>();
            String tempVal = "";
            if (val != String.Empty)
            {

                String[] strArray = val.Split(fg);

                for (int i = 0; i < strArray.Length; i++)
                {
                    tempVal = dealWithStrSortVal(strArray[i], "");
                    //判断是否有同样数据
                    if (dataArray.IndexOf(tempVal) < 0)
                    {
                        dataArray.Add(tempVal);
                    }
                }
                result = String.Join(fg.ToString(), dataArray);

            }
            return result;
        }
        public String dealWithStrSortVal(string val, String ch)
        {
            // Sorts single characters and keeps duplicates, so "311" gives "113".
            String result = "";
            List<String> valList = new List<string>();

            if (val != String.Empty)
            {
                for (int i = 0; i < val.Length; i++)
                {
                    valList.Add(val.Substring(i, 1));
                }
                valList.Sort();
                result = String.Join(ch, valList);
            }

            return result;
        }

        public String dealWitRepeathStrSortVal(string val, String ch)
        {
            // Like dealWithStrSortVal but drops repeated characters first, so "311" gives "13".
            // Spaces are kept as characters and sort first.
            String result = "";
            List<String> valList = new List<string>();

            if (val != String.Empty)
            {
                for (int i = 0; i < val.Length; i++)
                {
                    if (!valList.Contains(val.Substring(i, 1)))
                    {
                        valList.Add(val.Substring(i, 1));
                    }
                }
                valList.Sort();

                result = String.Join(ch, valList);
            }

            return result;
        }

        /// <summary>
        /// 处理hm_zu,dm_zh,mchc数据用户等情况
        /// </summary>
        /// <param name="data"></param>
        public Dictionary<String, String> dealWithHmZuData(Dictionary<String, String> data)
        {
            // Returns the same dictionary with a filtered condition, or a new empty one when every
            // group is dropped. The caller's dictionary is changed in place.
            Dictionary<String, String> result = new Dictionary<string, string>();
            if (data.Count > 0)
            {

                String oneTerm = dealWithHmZuData(data["condition"]);
                if (oneTerm.Length > 0)
                {
                    data["condition"] = oneTerm;
                    result = data;
                }
            }

            return result;


        }
        /// <summary>
        ///  处理hm_zu,dm_zh,mchc数据用户等情况
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public String dealWithHmZuData(String data)
        {
            // Drops only groups with is_use "0" and keeps groups that have no is_use key. Returns
            // "" for empty input or when nothing remains.
            String result = "";
            List<Dictionary<String, String>> ob = new List<Dictionary<string, string>>();
            if (data.Length > 0)
            {


                List<Dictionary<String, String>> jsonData = jsonToListd(data);
                foreach (Dictionary<String, String> list in jsonData)
                {
                    //"is_use"=0没有条件
                    if (list.ContainsKey("is_use") && list["is_use"].Equals("0"))
                    {
                        continue;
                    }
                    else
                        ob.Add(list);
                }


                if (ob.Count > 0)
                {
                    result = ListToJson(ob);
                }
            }

            return result;


        }

        /// <summary>
        /// 字符转数组
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public List<String> stringToList(String val)
        {
            // Returns the characters one by one. The trim runs inside the loop and i is compared
            // with the trimmed length, so "'123'" gives "1", "2", "3", while plain digits are
            // unchanged.
            List<String> result = new List<string>();
            if (val != String.Empty)
            {
                for (int i = 0; i < val.Length; i++)
                {
                    val = val.Trim(new char[] { '\'', '\"', '\\', '\0', '\a', '\b', '\f', '\n', '\r', '\t', '\v' });  // 删掉转义字符
                    result.Add(val.Substring(i, 1));
                }
            }
            return result;
        }
        /// <summary>
        /// 字符转数组
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public List<String> stringToListX(String val)
        {
            // Like stringToList but keeps a bracketed run as one item, so "1[23]4" gives "1",
            // "[23]", "4". An unclosed "[" runs to the end, so "1[23" gives "1", "[23".
            List<String> result = new List<string>();
            if (val != String.Empty)
            {
                String item = "";
                String sumStr = "";
                for (int i = 0; i < val.Length; i++)
                {
                    sumStr = "";
                    val = val.Trim(new char[] { '\'', '\"', '\\', '\0', '\a', '\b', '\f', '\n', '\r', '\t', '\v' });  // 删掉转义字符


                    item = val.Substring(i, 1);
                    if (item.Equals("["))
                    {
                        sumStr = item;
                        while (!item.Equals("]") && i < val.Length - 1)
                        {
                            i++;
                            item = val.Substring(i, 1);
                            sumStr += item;
                        }
                        result.Add(sumStr);
                    }
                    else
                    {
                        result.Add(item);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// 清除文件信息
        /// </summary>
        public void clearDataInfo()
        {
            // Empties the settings file but keeps textName, textPwd and jz_pwd. They are read
            // before the wipe and written back after it; reading them afterwards would find
            // nothing. Keys that were missing come back as "".
            entitys entity = new entitys();
            String rootUrl = entity.rootUrl;

            String pUrl = entity.rootUrl + "/config/" + entity.filterText;

            String userName = readFilterData("textName");
            String pass = readFilterData("textPwd");
            String jz_pwd = readFilterData("jz_pwd"); 


            saveCacheData(pUrl, "");

            saveFilterData("textName", userName);
            saveFilterData("textPwd", pass);
            saveFilterData("jz_pwd", jz_pwd);

        }


        /// <summary>
        /// 清楚界面数据
        /// </summary>
        /// <param name="forms"></param>
        public void clearDataControl(Form forms)
        {


            // Resets the form's direct controls and one level inside Panels and GroupBoxes: text
            // to "", CheckBoxes unchecked, ComboBoxes and DomainUpDowns to "0", grids cleared,
            // ListBoxes emptied. RadioButtons are not touched.
            foreach (Control c in forms.Controls)
            {
                if (c is System.Windows.Forms.Panel)
                {
                    foreach (Control pscell in c.Controls)
                    {
                        if (pscell is System.Windows.Forms.TextBox)
                        {
                            TextBox text = (System.Windows.Forms.TextBox)pscell;
                            setFormControlsVal(forms, text.Name, "");
                        }
                        else if (pscell is System.Windows.Forms.CheckBox)
                        {
                            CheckBox check = (System.Windows.Forms.CheckBox)pscell;
                            setFormControlsVal(forms, check.Name, "0");
                        }
                        else if (pscell is System.Windows.Forms.ComboBox)
                        {
                            ComboBox check = (System.Windows.Forms.ComboBox)pscell;
                            setFormControlsVal(forms, check.Name, "0");
                        }
                    }
                }
                else if (c is System.Windows.Forms.GroupBox)
                {
                    foreach (Control pscell in c.Controls)
                    {
                        if (pscell is System.Windows.Forms.DataGridView)
                        {
                            DataGridView text = (System.Windows.Forms.DataGridView)pscell;
                            clearDtaGridView(forms, text.Name);
                        }
                        else if (pscell is System.Windows.Forms.DomainUpDown)
                        {
                            DomainUpDown check = (System.Windows.Forms.DomainUpDown)pscell;
                            setFormControlsVal(forms, check.Name, "0");
                        }
                        else if (pscell is System.Windows.Forms.ListBox)
                        {
                            ListBox check = (System.Windows.Forms.ListBox)pscell;
                            String[] val = new String[0];
                            filterData(forms, check.Name, val, 0);
                        }
                        else if (pscell is System.Windows.Forms.TextBox)
                        {
                            TextBox text = (System.Windows.Forms.TextBox)pscell;
                            setFormControlsVal(forms, text.Name, "");
                        }
                    }
                }
                else if (c is System.Windows.Forms.CheckBox)
                {
                    CheckBox check = (System.Windows.Forms.CheckBox)c;
                    setFormControlsVal(forms, check.Name, "0");
                }
                else if (c is System.Windows.Forms.ComboBox)
                {
                    ComboBox check = (System.Windows.Forms.ComboBox)c;
                    setFormControlsVal(forms, check.Name, "0");
                }
                else if (c is System.Windows.Forms.TextBox)
                {
                    TextBox text = (System.Windows.Forms.TextBox)c;
                    setFormControlsVal(forms, text.Name, "");
                }

            }


        }



        /// <summary>
        /// 获取字符串中不同字符的个数
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public int arrayListNum(String val)
        {
            // Counts distinct characters; "112" gives 2 and "" gives 0. zszlfkFilterData uses it
            // to group values.
            int result = 0;
            if (val.Length > 0)
            {
                List<String> tempList = stringToList(val);
                List<String> dictList = tempList.Distinct().ToList();
                result = dictList.Count();
            }

            return result;
        }
        /// <summary>
        /// 判断是否是素数
        /// </summary>
        /// <param name="number"></param>
        /// <returns></returns>
        public bool judegPrimeNum(int number)
        {
            // Trial division by every i from 2 while i <= sqrt(number): 9 fails at i = 3 and 7
            // passes.
            for (int i = 2; i <= Math.Sqrt(number); i++)
            {
                if (number % i == 0)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// 判断是否数字
        /// </summary>
        /// <param name="n"></param>
        /// <returns></returns>
        public bool judegIsNum(String n)
        {
            // Accepts anything Convert.ToInt32 can parse, including a leading sign. "", " ",
            // letters and values outside Int32 fail.
            try
            {
                int r = Convert.ToInt32(n);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public String stringDistinct(String[] val, String fg)
        {
            // Keeps the first occurrence of each item in order, so "3 1 3" split on spaces gives
            // "3 1". An empty array gives "".
            String result = "";

            if (val.Length > 0)
            {
                List<String> tempList = new List<string>();

                for (int i = 0; i < val.Length; i++)
                {

                    if (!tempList.Contains(val[i]))
                    {
                        tempList.Add(val[i]);
                    }

                }
                result = String.Join(fg, tempList);
            }
            return result;
        }

        /// <summary>
        /// 获取位或者星数据
        /// </summary>
        /// <returns></returns>
        public String getStarText()
        {
            // Maps entitys.bits "2" to "5" to a label and treats an empty bits as "3". Any other
            // value has no entry and ToString on null throws.
            String result = "";
            Hashtable termData = new Hashtable();
            termData.Add("2", "【二星】");
            termData.Add("3", "【三星】");
            termData.Add("4", "【四星】");
            termData.Add("5", "【五星】");
            String bit = entitys.bits;
            if (String.IsNullOrEmpty(bit))
            {
                bit = "3";
            }
            result = termData[bit].ToString();
            return result;
        }

        /// <summary>
        /// 获取窗体名称
        /// </summary>
        /// <returns></returns>
        public String getFormName(String name)
        {
            // Maps a form key to its display name and returns "" for unknown keys;
            // dataGridViewJumpUrl builds a panel name from it.
            String result = "";
            Hashtable termData = new Hashtable();
            termData.Add("basis", "常用条件");
            termData.Add("hezhi", "和值条件");
            termData.Add("shape", "形态条件");
            termData.Add("hm_zu", "组合条件");
            termData.Add("dm_zh", "胆码匹配");
            termData.Add("mchc", "码差合差");
            termData.Add("dwfs", "定位复式");
            termData.Add("dzfj", "断组分解");
            termData.Add("jiaojitool", "交集工具");
            if (termData.ContainsKey(name))
            {
                result = termData[name].ToString();
            }
            return result;
        }
    }
}
