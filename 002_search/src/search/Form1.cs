/*
 * Turns pasted draw numbers and ranking lists into position statistics and per-draw extracts. The
 * two paste handlers put clipboard text into the kjData or sortsData box and rebuild the ranking
 * entries against the draws with dealWithData. They then call dealWiths, which uses
 * dealWithSortData and sortDataDealWith to turn each drawn digit's 1-based place in its ranking
 * into a list of places ordered by how often each was hit, shown in sortText. extractRun reads the
 * same boxes plus the mode, count and spec fields, fills the extractData grid with one row per
 * draw, and copeFun copies that grid. All state lives in the form's controls: loadData restores
 * them from a JSON settings file at startup, and saveData writes them back when the form closes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
namespace search
{
	public partial class Form1 : Form
	{
		public Form1()
		{
			// InitializeComponent must run first, because every later call passes this form
			// together with a control name such as "qishu" or "kjData".
			InitializeComponent();

			//初始化表单背景
			string web_backgroundImage="blue";
			filter.common.filtercom fcom = new filter.common.filtercom();
			fcom.siteBackgroundImage(this, web_backgroundImage, "");
			//初始化提取期数
			loadnum();
			//加载数据
			loadData();
		}
		/// <summary>
		/// 初始化提取期数
		/// </summary>
		public void loadnum(){
			filter.common.funclass fclass = new filter.common.funclass();
			// Called with the control name and the numbers 1, 2000 and 0; qishu later caps how
			// many draws extractRun processes.
			fclass.setHmDomainUpDown(this,"qishu",1,2000,0);
		}
		/// <summary>
		/// 搜索开奖号
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void butPaste(object sender, EventArgs e)
		{
			// Handles the draw paste button: it fills the draw box from the clipboard and, when
			// rankings are already present, refreshes the ranking box and the statistics.
			filter.common.filtercom fcom = new filter.common.filtercom();
			filter.common.funclass fclass = new filter.common.funclass();
			string fid = "kjData";
			//复制剪贴板
			IDataObject iData = Clipboard.GetDataObject();
			//判断获取的剪贴板的数据是否以Text格式存在
			if (iData.GetDataPresent(DataFormats.Text)){
				string val = (string)iData.GetData(DataFormats.Text);//转换为字符串
				// val1 has every line break turned into a space and is the space-separated draw
				// list given to dealWithData and dealWiths. val then turns every space back into a
				// line break, so the box gets one draw per line and the split on ' ' below yields
				// a single element holding all the text.
				string val1 = val.Replace("\r\n", " ");//先替换换行再替换空格
				val = val1.Replace(" ","\r\n");//恢复换行
				if(val.Length>0){
					//分割
					string[] myArr = val.Split(new char[]{' '});
					//过滤数据
					fcom.filterData(this ,fid,myArr,0);
				}
				// The ranking box is flattened the same way and its square brackets removed, so
				// each ranking line becomes one space-separated entry lined up with the draw at
				// the same index.
				string sfid = fcom.getFormControlsVal(this,"sortsData");
				sfid = sfid.Replace("\r\n"," ");
				//list 对比
				sfid = sfid.Replace("[","");
				sfid = sfid.Replace("]","");
				// With no ranking text, only the draw box is refreshed and no statistics are made.
				if(sfid.Length>0){
					//处理数据
					val = dealWithData(val1,sfid);
					//分割
					val = val.Replace(" ","\r\n");
					if(val.Length>0){
						string[] myArr1 = val.Split(new char[]{' '});
						//过滤数据
						fcom.filterData(this ,"sortsData",myArr1,0);
					}
					//处理统计
					dealWiths(val1,sfid);
				}
			}
		}
		/// <summary>
		/// 搜索排序
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void butPaste1(object sender, EventArgs e)
		{
			// Handles the ranking paste button, which is also wired to that button's TextChanged.
			// Pasted lines become space-separated entries in val1, paired by index with the draws
			// already in kjData. The ranking box keeps the square brackets; the statistics get the
			// rankings without them, as in butPaste.
			filter.common.filtercom fcom = new filter.common.filtercom();
			filter.common.funclass fclass = new filter.common.funclass();
			string fid = "sortsData";
			//复制剪贴板
			IDataObject iData = Clipboard.GetDataObject();
			//判断获取的剪贴板的数据是否以Text格式存在
			if (iData.GetDataPresent(DataFormats.Text))
			{
				string val = (string)iData.GetData(DataFormats.Text);//转换为字符串
				string val1 = val.Replace("\r\n"," ");
				string sfid = fcom.getFormControlsVal(this,"kjData");
				//list 对比 字符串
				sfid = sfid.Replace("\r\n"," ");
				// With no draws yet, val stays the raw pasted text, so the ranking box still gets
				// the pasted lines, and dealWiths returns early on the empty draw list.
				if(sfid.Length>0){
					//处理数据
					val = dealWithData(sfid,val1);
				}
				//分割
				val = val.Replace(" ","\r\n");
				if(val.Length>0){
					string[] myArr1 = val.Split(new char[]{' '});
					//过滤数据
					fcom.filterData(this ,fid,myArr1,0);
				}
				//处理统计
				dealWiths(sfid,val1.Replace("[","").Replace("]",""));
			}
		}
		/// <summary>
		/// 取交集
		/// </summary>
		/// <param name="val">开奖号</param>
		/// <param name="val2">sortsData</param>
		/// <returns></returns>
		public string dealWithData(string val,string val2){
			// Pairs draws and rankings by index and returns only the rankings, one space-separated
			// entry per pair; entries past the shorter list are dropped. Example: 3 draws and 5
			// rankings give 3 entries.
			string rs = "";
			filter.common.filtercom fcom = new filter.common.filtercom();
			//分割
			string[] myArray = val.Split(new char[]{' '});
			string[] myArray2 = val2.Split(new char[]{' '});
			//去交集
			List<string> myList= new List<string>();
			int tal = myArray2.Length;
			if(tal>myArray.Length){
				tal = myArray.Length;
			}
			for(int i=0;i<tal;i++){
				//检查是否有-数据
				if(myArray2[i].Contains("-")){
					// A ranking with '-' is treated as one group per digit position; each group is
					// rebuilt from fcom.stringToList and the groups are rejoined with '-'. yval[j]
					// is read for every group, so the draw must give at least as many elements as
					// the ranking has groups.
					string[] clw = myArray2[i].Split(new char[]{'-'});
					List<string> yval = fcom.stringToList(myArray[i]);
					List<string> yval1 = new List<string>();
					for(int j=0;j<clw.Length;j++){
						List<string> clwval = fcom.stringToList(clw[j]);
						for(int k=0;k<clwval.Count;k++){
							if(yval[j].Equals(clwval[k])){
								clwval[k] = clwval[k];
							}
						}
						yval1.Add(string.Join("",clwval));
					}
					myList.Add(string.Join("-",yval1));
				}else{
					// A ranking without '-' is rebuilt from stringToList as one undivided string.
					List<string> clw = fcom.stringToList(myArray2[i]);
					for(int j=0;j<clw.Count;j++){
						if(myArray[i].Contains(clw[j])){
							clw[j] = clw[j];
						}
					}
					myList.Add(string.Join("",clw));
				}
			}
			//合并字符串
			rs = string.Join(" ",myList);
			return rs;
		}
		/// <summary>
		/// 处理统计,数据
		/// </summary>
		/// <param name="val">开奖号</param>
		/// <param name="val2">排序</param>
		public void dealWiths(string val,string val2){
			filter.common.filtercom fcom = new filter.common.filtercom();
			// dealWithSortData returns the ordered place list of each group joined with '-'. In
			// positioned mode there is one part per group and each part gets a place label from
			// getW; otherwise the single list gets only the 排序： prefix.
			string cdata = dealWithSortData(val,val2);
			if(""!=cdata){
				string[] cdatas = cdata.Split(new char[]{'-'});
				if(cdatas.Length>1){
					// getW has labels only for 2 to 5 groups and returns null otherwise, so
					// positioned rankings are expected to have 2 to 5 groups.
					string[] ydata = getW(cdatas.Length);
					for (int i = 0; i < cdatas.Length; i++) {
						cdatas[i] = ydata[i]+"排序："+cdatas[i];
					}
				}else{
					cdatas[0]="排序："+cdatas[0];
				}
				fcom.filterData(this,"sortText",cdatas,1);
			}
		}
		/// <summary>
		/// 判断数
		/// </summary>
		/// <param name="n"></param>
		/// <returns></returns>
		public string[] getW(int n){
			// Maps a group count to place names, highest place first, so group 0 gets the highest
			// place; for example, 3 gives 百位, 十位, 个位.
			string[] rs = null;
			switch (n) {
				case 5:
					rs = new string[]{"万位","千位","百位","十位","个位"};
					break;
				case 4:
					rs = new string[]{"千位","百位","十位","个位"};
					break;
				case 3:
					rs = new string[]{"百位","十位","个位"};
					break;
				case 2:
					rs = new string[]{"十位","个位"};
					break;
				default:
					break;
			}
			return rs;
		}
		/// <summary>
		/// 处理排序数据
		/// </summary>
		/// <param name="val"></param>
		/// <param name="val2"></param>
		public string dealWithSortData(string val,string val2){
			string rs="";
			// Empty draws or rankings give an empty result, which dealWiths treats as nothing to
			// show.
			if(val.Trim()=="" || val2.Trim()==""){
				return rs;
			}
			filter.common.filtercom fcom = new filter.common.filtercom();
			//分割
			string[] myArray = val.Split(new char[]{' '});
			string[] myArray2 = val2.Split(new char[]{' '});
			//定位，不定位
			string rn = "";
			string dwn = fcom.getFormControlsVal(this,"dw");
			string is_xs = fcom.getFormControlsVal(this,"is_xs");
			// The dw radio button decides the mode. "1" means positioned, matching each digit of a
			// draw against the ranking group with the same index; any other value pools all digits
			// against the whole ranking line.
			if(dwn.Equals("1")){
				rn="dw";
			}else{
				rn="bdw";
			}
			//处理数据
			int tal = myArray2.Length;
			// Only draws and rankings paired by index count; extra entries on the longer side are
			// ignored.
			if(tal>myArray.Length){
				tal = myArray.Length;
			}
			if(rn.Equals("dw")){
				// The group count comes from the first ranking only. cdWei holds one column of
				// places per group, with one cell per draw, so a later ranking with more groups
				// than the first runs past cdWei.
				int sn = myArray2[0].Split(new char[]{'-'}).Length;
				string[][] cdWei = new string[sn][];
				for(int i=0;i<sn;i++){
					cdWei[i] = new string[tal];
				}
				for(int i=0;i<tal;i++){
					string[] clw = myArray2[i].Split(new char[]{'-'});
					List<string> yval = fcom.stringToList(myArray[i]);
					List<string> yval1 = new List<string>();
					for(int j=0;j<clw.Length;j++){
						// IndexOf gives a 0-based offset within the group text, so +1 makes a
						// 1-based place, and a digit missing from its group becomes 0. Example:
						// digit "3" in group "5830129746" is at offset 2, so its place is 3.
						int clwIntex = clw[j].IndexOf(yval[j])+1;
						cdWei[j][i] = clwIntex.ToString();
					}
				}
				//处理排序
				List<string> cWei = new List<string>();
				// Each group's places are ordered separately, and the lists are joined with '-' in
				// group order.
				for(int k=0;k<sn;k++){
					string  wval = sortDataDealWith(cdWei[k],is_xs);
					cWei.Add(wval);
				}
				//合并统计
				rs = string.Join("-",cWei);
			}else{
				//不定位
				List<string> dwval = new List<string>();
				for(int i=0;i<tal;i++){
					List<string> yval = fcom.stringToList(myArray[i]);
					for(int j=0;j<yval.Count;j++){
						// In unpositioned mode each draw element is looked up in the whole ranking
						// line, so when the line contains '-' the offset counts across groups and
						// separators.
						int clwIntex = myArray2[i].IndexOf(yval[j])+1;
						dwval.Add(""+clwIntex);
					}
				}
				rs = sortDataDealWith(dwval.ToArray(),is_xs);
			}
			return rs;
		}
		/// <summary>
		/// 统计个数
		/// </summary>
		/// <param name="cdata"></param>
		/// <returns></returns>
		public string sortDataDealWith(string[] cdata,string xs){
			// Counts how often each place occurs and returns all places ordered by count, highest
			// first, as a comma-separated string; null input gives an empty string.
			string rs="";
			if(cdata!=null){
				Dictionary<string, int> myDic = new Dictionary<string, int>();
				for (int i = 0; i < cdata.Length; i++) {
					if (myDic.ContainsKey(cdata[i])){
		                myDic[cdata[i]]+=1;
		            } else {
		                myDic.Add(cdata[i], 1);
		            }
				}
				//完整数据
				for (int i = 10; i>0; i--) {
					// Places 1 to 10 are always added with a count of 0 if unseen, so every place
					// appears in the result. A place of 0, from a missing digit, is kept only when
					// it occurred.
					if(!myDic.ContainsKey(""+i)){
						myDic.Add(""+i,0);
					}
				}
				//排序得出 ToDictionary
				if("1".Equals(xs)){
					
				   	// Ties are broken on the string keys, ascending when xs is "1" and descending
				   	// otherwise, and string order puts "10" between "1" and "2". Example: places
				   	// 4, 4, 7 with xs "1" give 4,7,1,10,2,3,5,6,8,9.
				   	myDic = myDic.OrderByDescending(o=>o.Value).ThenBy(n=>n.Key).ToDictionary(n=>n.Key,o=>o.Value);
				}else{
					
				   	myDic = myDic.OrderByDescending(o=>o.Value).ThenByDescending(n=>n.Key).ToDictionary(n=>n.Key,o=>o.Value);
				}
			    List<string> mykey = new List<string>();
			    List<string> mykey1 = new List<string>();
			    foreach (var item in myDic)
			    {
			        mykey.Add(item.Key.ToString());
			        mykey1.Add(item.Key+"("+item.Value.ToString()+") ");
			    }
			    // Only the keys are returned; the counts serve just for ordering.
			    rs = string.Join(",",mykey);
			}
			return rs;
		}
		void extract(object sender, EventArgs e)
		{
			extractRun();
		}
		/// <summary>
		/// 执行提取1
		/// </summary>
		public void extractRun(){
			// Rebuilds the extractData grid with one row per draw: the draw line goes in column
			// kjh and the ranking elements picked by the wshu spec go in column tq. Runs from the
			// 提取 button and after the settings load.
			filter.common.filtercom fcom = new filter.common.filtercom();
			fcom.clearDtaGridView(this,"extractData");
			string dww = "";
			string wdww = fcom.getFormControlsVal(this,"dw");
			string ndww = fcom.getFormControlsVal(this,"bdw");
			string wn = fcom.getFormControlsVal(this,"wshu");
			// A blank spec gets a default: "1|10" in unpositioned mode, and "1|10-1|10-1|10" in
			// positioned mode, which has one '-' part per group and so covers up to three groups.
			if(wn.Trim().Length==0){
				wn = "1|10";
				if(wdww.Equals("1")){
					wn = "1|10-1|10-1|10";
				}
			}
			if(wdww.Equals("1")){
				dww="dw";
			}else{
				dww="bdw";
			}
			string is_xs = fcom.getFormControlsVal(this,"is_xs");
			string n = fcom.getFormControlsVal(this,"qishu");
			string val = fcom.getFormControlsVal(this,"kjData");
			string val1 = fcom.getFormControlsVal(this,"sortsData");
			string[] myArray = null;
			string[] myArray1 = null;
			Dictionary<int, int> myDic = null;
			List<string> listWei = null;
			if(val.Length>0 && val1.Length>0){
				if(dww.Equals("bdw")){
					// Splitting on both CR and LF with empty entries removed gives one element per
					// non-blank line, so each draw pairs with the ranking on the same non-blank
					// line.
					myArray = val.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					myArray1 = val1.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					int tal = Math.Min(myArray.Length, myArray1.Length);
					// qishu caps the row count only when it is smaller than the number of pairs;
					// int.Parse throws on text that is not a number.
					if(n.Length>0 && int.Parse(n)<tal){
						tal = int.Parse(n);
						if(tal>myArray.Length){
							tal = myArray.Length;
						}
						if(tal>myArray1.Length){
							tal = myArray1.Length;
						}
					}
					for(int i=0;i<tal;i++){
						myDic = new Dictionary<int, int>();
						listWei = new List<string>();
						string sdate = myArray[i];
						string rdate = myArray1[i].Replace("[","");
						rdate = rdate.Replace("]","");
						List<string> yval = fcom.stringToList(rdate);
						List<string> yval1 = new List<string>();
						//截取
						if(wn.Length>0){
							// In unpositioned mode the spec lists comma-separated 1-based
							// positions into the characters of the bracket-stripped ranking line.
							// Example: spec "1,3" on "[5830129746]" picks "5" and "3", so tq is
							// "53".
							string[] wi = wn.Split(new char[]{','});
							for (int j = 0; j < wi.Length; j++) {
								if(wi[j].IndexOf("|")>=0){
									string[] wi1 = wi[j].Split(new char[]{'|'});
									for(int k=int.Parse(wi1[0])-1;k<=int.Parse(wi1[1])-1;k++){
										yval1.Add(rdate[k].ToString());
									}
								}else{
									yval1.Add(rdate[int.Parse(wi[j])-1].ToString());
								}
							}
						}else{
							yval1 = fcom.stringToListX(myArray1[i]);
						}
						Dictionary<string,string> datav=new Dictionary<string,string>();
						// Each row is handed over as a dictionary keyed by the grid column names
						// kjh and tq.
						datav.Add("kjh",myArray[i].ToString());
						datav.Add("tq",string.Join("",yval1));
						fcom.addDataGridViewOne(this,datav,"extractData");
					}
				}else{
					myArray = val.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					myArray1 = val1.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					int tal = Math.Min(myArray.Length, myArray1.Length);
					if(n.Length>0 && int.Parse(n)<tal){
						tal = int.Parse(n);
						if(tal>myArray.Length){
							tal = myArray.Length;
						}
						if(tal>myArray1.Length){
							tal = myArray1.Length;
						}
					}
					string[] myW =null;
					//列转行保存
					List<string> ckv = null;
					List<string> todatav = null;
					for(int i=0;i<tal;i++){
						ckv=new List<string>();
						todatav=new List<string>();
						myDic = new Dictionary<int, int>();
						string wrdate = myArray1[i].Replace("[","");
						wrdate = wrdate.Replace("]","");
						string sdate = myArray[i];
						//分组
						if(wrdate.IndexOf("-")>=0){
							myW = wrdate.Split(new char[]{'-'});
						}else{
							myW = new string[]{wrdate};
						}
						// The spec is split on '-' into one part per group, so ws[j] must exist
						// for every group j. Within a part, commas separate picks and "a|b" is an
						// inclusive 1-based range. Example: "1|3-2" takes elements 1 to 3 of the
						// first group's stringToList result and element 2 of the second.
						string[] ws = wn.Split(new char[]{'-'});
						for(int j=0;j<myW.Length;j++){
							List<string> tval = fcom.stringToList(myW[j]);
							List<string> tval1 = new List<string>();
							//截取
							if(wn.Length>0){
								string[] wi = ws[j].Split(new char[]{','});
								for (int k = 0; k < wi.Length; k++) {
									if(wi[k].IndexOf("|")>=0){
										string[] wi1 = wi[k].Split(new char[]{'|'});
										for(int l=int.Parse(wi1[0])-1;l<=int.Parse(wi1[1])-1;l++){
											tval1.Add(tval[l]);
										}
									}else{
										tval1.Add(tval[int.Parse(wi[k])-1]);
									}
								}
							}else{
								tval1 = fcom.stringToListX(myArray1[i]);
							}
							//保存
							ckv.Add(string.Join("",tval1));
						}
						Dictionary<string,string> datav=new Dictionary<string,string>();
						datav.Add("kjh",myArray[i].ToString());
						// Picks are joined per group and the groups are joined with '-', mirroring
						// the layout of the ranking.
						datav.Add("tq",string.Join("-",ckv));
						fcom.addDataGridViewOne(this,datav,"extractData");
					}
				}
			}
		}
		/// <summary>
		/// 执行提取
		/// </summary>
		public void extractRuns(){
			filter.common.filtercom fcom = new filter.common.filtercom();
			fcom.clearDtaGridView(this,"extractData");
			string dww = "";
			string wdww = fcom.getFormControlsVal(this,"dw");
			string ndww = fcom.getFormControlsVal(this,"bdw");
			if(wdww.Equals("1")){
				dww="dw";
			}else{
				dww="bdw";
			}
			string is_xs = fcom.getFormControlsVal(this,"is_xs");
			string n = fcom.getFormControlsVal(this,"qishu");
			string wn = fcom.getFormControlsVal(this,"wshu");
			if(wn.Trim().Length==0){
				wn = "1-10";
			}
			string val = fcom.getFormControlsVal(this,"kjData");
			string val1 = fcom.getFormControlsVal(this,"sortsData");
			string[] myArray = null;
			string[] myArray1 = null;
			Dictionary<int, int> myDic = null;
			List<string> listWei = null;
			if(val.Length>0 && val1.Length>0){
				if(dww.Equals("bdw")){
					myArray = val.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					myArray1 = val1.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					int tal = Math.Min(myArray.Length, myArray1.Length);
					if(n.Length>0 && int.Parse(n)<tal){
						tal = int.Parse(n);
						if(tal>myArray.Length){
							tal = myArray.Length;
						}
						if(tal>myArray1.Length){
							tal = myArray1.Length;
						}
					}
					for(int i=0;i<tal;i++){
						myDic = new Dictionary<int, int>();
						listWei = new List<string>();
						List<string> yval = fcom.stringToList(myArray[i]);
						foreach (string item in yval) {
							string rdate = myArray1[i].Replace("[","");
							rdate = rdate.Replace("]","");
							//列表下标+1
							int listIntex = rdate.IndexOf(item)+1;
							//判断字典中是否存在
							if (myDic.ContainsKey(listIntex)){
				                myDic[listIntex]+=1;
				            } else {
				                myDic.Add(listIntex, 1);
				            }
				            listWei.Add(listIntex.ToString());
						}
						//完整数据
						for (int k = 10; k>0; k--) {
							if(!myDic.ContainsKey(k)){
								myDic.Add(k,0);
							}
						}
						if(is_xs.Equals("1")){
						   	myDic = myDic.OrderByDescending(o=>o.Value).ThenBy(x=>x.Key).ToDictionary(x=>x.Key,o=>o.Value);
						}else{
						   	myDic = myDic.OrderByDescending(o=>o.Value).ThenByDescending(x=>x.Key).ToDictionary(x=>x.Key,o=>o.Value);
						}
						//分开来处理
						List<string> mykey = new List<string>();
					    List<string> mykey1 = new List<string>();
					    foreach (var item in myDic)
					    {
					        mykey.Add(item.Key.ToString());
					        mykey1.Add(item.Key+"("+item.Value.ToString()+") ");
					    }
					    List<string> ydatav1=new List<string>();
					    //截取
						if(wn.Length>0){
							string[] wi = wn.Split(new char[]{' '});
							for (int j = 0; j < wi.Length; j++) {
								if(wi[j].IndexOf("-")>=0){
									string[] wi1 = wi[j].Split(new char[]{'-'});
									for(int k=int.Parse(wi1[0])-1;k<=int.Parse(wi1[1])-1;k++){
										ydatav1.Add(mykey[k]);
									}
								}else{
									ydatav1.Add(mykey[int.Parse(wi[j])-1]);
								}
							}
						}else{
							ydatav1 = mykey;
						}
					    Dictionary<string,string> datav=new Dictionary<string,string>();
						datav.Add("kjh",myArray[i].ToString());
						datav.Add("tq",string.Join("",ydatav1));
						fcom.addDataGridViewOne(this,datav,"extractData");
					}
				}else{
					myArray = val.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					myArray1 = val1.Split("\r\n".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
					int tal = Math.Min(myArray.Length, myArray1.Length);
					if(n.Length>0 && int.Parse(n)<tal){
						tal = int.Parse(n);
						if(tal>myArray.Length){
							tal = myArray.Length;
						}
						if(tal>myArray1.Length){
							tal = myArray1.Length;
						}
					}
					string[] myW = null;
					List<string> ckv = null;
					List<string> todatav = null;
					for(int i=0;i<tal;i++){
						ckv=new List<string>();
						todatav=new List<string>();
						myDic = new Dictionary<int, int>();
						string rdate = myArray1[i].Replace("[","");
						rdate = rdate.Replace("]","");
						List<string> tval = fcom.stringToList(myArray[i]);
						//分组
						if(rdate.IndexOf("-")>=0){
							myW = rdate.Split(new char[]{'-'});
						}else{
							myW = new string[]{rdate};
						}
						//循环对比
						for(int j=0;j<tval.Count;j++){
							listWei = new List<string>();
							//列表下标+1
							int listIntex = myW[j].IndexOf(tval[j])+1;
							//判断字典中是否存在
							if (myDic.ContainsKey(listIntex)){
				                myDic[listIntex]+=1;
				            } else {
				                myDic.Add(listIntex, 1);
				            }
				            listWei.Add(listIntex.ToString());
							//完整数据
							for (int k = 10; k>0; k--) {
								if(!myDic.ContainsKey(k)){
									myDic.Add(k,0);
								}
							}
							if(is_xs.Equals("1")){
							   	myDic = myDic.OrderByDescending(o=>o.Value).ThenBy(x=>x.Key).ToDictionary(x=>x.Key,o=>o.Value);
							}else{
							   	myDic = myDic.OrderByDescending(o=>o.Value).ThenByDescending(x=>x.Key).ToDictionary(x=>x.Key,o=>o.Value);
							}
							//分开来处理
							List<string> mykey = new List<string>();
						    List<string> mykey1 = new List<string>();
						    foreach (var item in myDic)
						    {
						        mykey.Add(item.Key.ToString());
						        mykey1.Add(item.Key+"("+item.Value.ToString()+") ");
						    }
						    //保存
						    ckv.Add(string.Join(",",mykey));
						    //截取
						    List<string> ydatav1=new List<string>();
							if(wn.Length>0){
								string[] wi = wn.Split(new char[]{' '});
								for (int m = 0; m < wi.Length; m++) {
									if(wi[m].IndexOf("-")>=0){
										string[] wi1 = wi[m].Split(new char[]{'-'});
										for(int k=int.Parse(wi1[0])-1;k<=int.Parse(wi1[1])-1;k++){
											ydatav1.Add(mykey[k]);
										}
									}else{
										ydatav1.Add(mykey[int.Parse(wi[m])-1]);
									}
								}
							}else{
								ydatav1 = mykey;
							}
							//保存
							todatav.Add(string.Join("",ydatav1));
						}
						Dictionary<string,string> datav=new Dictionary<string,string>();
						datav.Add("kjh",myArray[i].ToString());
						datav.Add("tq",string.Join("-",todatav));
						fcom.addDataGridViewOne(this,datav,"extractData");
					}
				}
			}
		}
		/// <summary>
		/// 关闭表单运行保存方法
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void closeRun(object sender, FormClosingEventArgs e)
		{
			// Runs on FormClosing, so the inputs are written before the form goes away. saveData
			// reports its own errors instead of throwing, so a failed save does not stop the
			// close.
			saveData();
		}
		/// <summary>
		/// 加载数据
		/// </summary>
		public void loadData(){
			// Restores the inputs from the settings file and rebuilds the grid; an empty file
			// leaves every control untouched.
			filter.common.filtercom fcom = new filter.common.filtercom();
			string rfiltData = readFilterData();
			Dictionary<string,string> valData = new Dictionary<string, string>();
			if(rfiltData.Length>0){
				valData = fcom.jsonToList(rfiltData);
				if(valData.ContainsKey("kjData")){
					fcom.setFormControlsVal(this, "kjData", valData["kjData"]);
				}
				if(valData.ContainsKey("sortsData")){
					fcom.setFormControlsVal(this, "sortsData", valData["sortsData"]);
				}
				// dw is written only when it was saved as "1", because bdw starts checked in the
				// designer and other values keep that default.
				if(valData.ContainsKey("dw") && valData["dw"].Equals("1")){
					fcom.setFormControlsVal(this, "dw", valData["dw"]);
				}
				if(valData.ContainsKey("qishu")){
					fcom.setFormControlsVal(this, "qishu", valData["qishu"]);
				}
				if(valData.ContainsKey("wshu")){
					fcom.setFormControlsVal(this, "wshu", valData["wshu"]);
				}
				if(valData.ContainsKey("is_xs")){
					fcom.setFormControlsVal(this, "is_xs", valData["is_xs"]);
				}
				// Runs only after every control is set, since extractRun reads them all.
				extractRun();
			}
		}
		/// <summary>
		/// 读取文件数据
		/// </summary>
		/// <returns></returns>
		public string readFilterData(){
			// Returns the raw text of the settings file at rootUrl + "/config/" + filterText.
			// checkDir and createFile are called on the folder and the file before the whole file
			// is read.
			string rs="";
			filter.common.entitys entitys = new filter.common.entitys();
			filter.common.filtercom fcom = new filter.common.filtercom();
			string pathf = entitys.rootUrl+"/config/";
			string pathNameLoad = entitys.rootUrl+"/config/"+entitys.filterText;
			Dictionary<string,string> retdata = new Dictionary<string,string>();
			//检查文件夹是否存在
			fcom.checkDir(pathf);
			//检查文件是否存在
			fcom.createFile(pathNameLoad);
			//读取文件中配置数据
			rs = File.ReadAllText(pathNameLoad);
			return rs;
		}
		/// <summary>
		/// 写入文件数据
		/// </summary>
		public void saveData(){
			// Reads the existing JSON first and overwrites or adds only the six input keys, so
			// other keys returned by jsonToList are written back unchanged.
			try{
				filter.common.entitys entitys = new filter.common.entitys();
				filter.common.filtercom fcom = new filter.common.filtercom();
				string pathf = entitys.rootUrl;
				string pathNameLoad = entitys.rootUrl+"/config/"+entitys.filterText;
				Dictionary<string,string> retdata = new Dictionary<string,string>();
				//检查文件是否存在
				fcom.createFile(pathNameLoad);
				//读取文件中配置数据
				string rs = File.ReadAllText(pathNameLoad);
				string kjData = fcom.getFormControlsVal(this, "kjData");
				string sortsData = fcom.getFormControlsVal(this, "sortsData");
				string dw = fcom.getFormControlsVal(this, "dw");
				string qishu = fcom.getFormControlsVal(this, "qishu");
				string wshu = fcom.getFormControlsVal(this, "wshu");
				string is_xs = fcom.getFormControlsVal(this, "is_xs");
				//处理数据
				if(rs.Length>0){
					retdata = fcom.jsonToList(rs);
				}
				if(retdata.ContainsKey("kjData")){
					retdata["kjData"]=kjData;
				}else{
					retdata.Add("kjData",kjData);
				}
				if(retdata.ContainsKey("sortsData")){
					retdata["sortsData"]=sortsData;
				}else{
					retdata.Add("sortsData",sortsData);
				}
				if(retdata.ContainsKey("dw")){
					retdata["dw"]=dw;
				}else{
					retdata.Add("dw",dw);
				}
				if(retdata.ContainsKey("qishu")){
					retdata["qishu"]=qishu;
				}else{
					retdata.Add("qishu",qishu);
				}
				if(retdata.ContainsKey("wshu")){
					retdata["wshu"]=wshu;
				}else{
					retdata.Add("wshu",wshu);
				}
				if(retdata.ContainsKey("is_xs")){
					retdata["is_xs"]=is_xs;
				}else{
					retdata.Add("is_xs",is_xs);
				}
				string text = fcom.ListToJson(retdata);
				//写入文件
				File.WriteAllText(pathNameLoad,text, System.Text.Encoding.UTF8);
			}catch(Exception error){
				MessageBox.Show(error.Message);
			}
		}
		void clearFun(object sender, EventArgs e)
		{
			// Clears the draw, ranking, statistics and spec fields and the grid; mode, qishu and
			// is_xs keep their values.
			filter.common.filtercom fcom = new filter.common.filtercom();
			fcom.setFormControlsVal(this,"kjData","");
			fcom.setFormControlsVal(this,"sortsData","");
			fcom.setFormControlsVal(this,"sortText","");
			fcom.setFormControlsVal(this,"wshu","");
			fcom.clearDtaGridView(this,"extractData");
		}
		void copeFun(object sender, EventArgs e)
		{
			filter.common.filtercom fcom = new filter.common.filtercom();
			// Rows come from copyDataGridViewData, are joined one per line and stripped of square
			// brackets before going to the clipboard; a null result leaves the clipboard as it
			// was.
			List<string> odata = fcom.copyDataGridViewData(this,"extractData",1);
			if(odata!=null){
				string rs= string.Join("\r\n",odata);
				rs = rs.Replace("[","");
				rs = rs.Replace("]","");
				Clipboard.SetDataObject(rs);
			}
		}
	}
}
