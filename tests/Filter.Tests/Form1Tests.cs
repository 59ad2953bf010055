/*
 * Drives search.Form1 through its buttons and public helpers. Draws go in kjData, bracketed digit
 * rankings in sortsData, a position spec in wshu and a row cap in qishu. button3 extracts the
 * ranked digits for each draw into the extractData grid, while button1 and button2 paste draws or
 * rankings from the clipboard. The form restores its six inputs from config/filter.txt at start
 * and writes them back on close. Each test runs on its own STA thread through Sta and writes that
 * file before opening the form, and a few tests reach internal filter.common helpers by
 * reflection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Newtonsoft.Json;
using search;
using Xunit;

namespace Filter.Tests
{
	// Runs search.Form1 as Program.Main makes it, on an STA thread (the clipboard needs one), under Xvfb.
	public class Form1Tests
	{
		/// <summary>
		/// Form1 reads filter.txt from this folder under the test binaries at startup and writes it
		/// on close.
		/// </summary>
		static readonly string configDir = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\') + "/config/";
		static readonly string settingsFile = configDir + "filter.txt";

		static void Sta(Action body)
		{
			Exception error = null;
			// An exception on the worker thread would not reach xUnit, so it is caught here and
			// rethrown on the test thread.
			Thread t = new Thread(() => { try { body(); } catch (Exception e) { error = e; } });
			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			t.Join();
			// Wrapping it with ToString keeps the worker's stack trace in the message.
			if (error != null) throw new Exception(error.ToString());
		}

		// Opens the form as the program does, after writing the settings it finds at startup (null: none).
		static Form1 Open(Dictionary<string, string> settings)
		{
			Directory.CreateDirectory(configDir);
			// null writes an empty file, so the form starts with no saved inputs. The file is
			// shared between tests, which works because xUnit runs a class's tests one at a time.
			File.WriteAllText(settingsFile, settings == null ? "" : JsonConvert.SerializeObject(settings));
			Form1 form = new Form1();
			form.Show();
			// Lets the messages queued by Show run before the test reads the controls.
			Application.DoEvents();
			return form;
		}

		static T C<T>(Form form, string name) where T : Control
		{
			// Searches nested containers; indexing the empty result throws if no control has that
			// name.
			return (T)form.Controls.Find(name, true)[0];
		}

		static void Click(Form form, string button)
		{
			C<Button>(form, button).PerformClick();
			Application.DoEvents();
		}

		static string[] Lines(Form form, string box)
		{
			// Splits on CRLF, the way the boxes store lines, drops blank lines and trims each one.
			return C<TextBox>(form, box).Text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries).Select(s => s.Trim()).ToArray();
		}

		static string[] Rows(Form form)
		{
			// Each grid row as draw=extracted digits, e.g. "111=530".
			return C<DataGridView>(form, "extractData").Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "=" + r.Cells[1].Value).ToArray();
		}

		[Fact]
		public void StartAppliesThemeFillsQishuAndRestoresTheLastInputs()
		{
			Sta(() =>
			{
				// dw "0" selects unpositioned mode and is_xs "1" ticks the box.
				Form1 form = Open(new Dictionary<string, string> {
					{ "kjData", "111\r\n122" }, { "sortsData", "[5830129746]\r\n[0123456789]" }, { "dw", "0" },
					{ "qishu", "5" }, { "wshu", "2" }, { "is_xs", "1" } });
				Assert.Equal(System.Drawing.ColorTranslator.FromHtml("#DCE8F5"), form.BackColor);
				DomainUpDown qishu = C<DomainUpDown>(form, "qishu");
				// qishu holds "1" to "2000" as text items.
				Assert.Equal(2000, qishu.Items.Count);
				Assert.Equal("1", qishu.Items[0]);
				Assert.Equal("2000", qishu.Items[1999]);
				Assert.Equal("5", qishu.Text);
				Assert.True(C<CheckBox>(form, "is_xs").Checked);
				Assert.Equal(new[] { "111", "122" }, Lines(form, "kjData"));
				// Startup also runs the extraction: spec "2" takes the second digit of each draw's
				// ranking, '8' from 5830129746 and '1' from 0123456789.
				Assert.Equal(new[] { "111=8", "122=1" }, Rows(form));
				form.Dispose();
			});
		}

		[Fact]
		public void PasteDrawsRealignsRankingsAndShowsPositionedStatistics()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				C<RadioButton>(form, "dw").Checked = true;
				// One ranking per place, hundreds-tens-ones, joined by '-', the way positioned
				// mode reads them.
				string ranking = "[0123456789]-[9876543210]-[5678901234]";
				C<TextBox>(form, "sortsData").Text = string.Join("\r\n", ranking, ranking, ranking, ranking);
				Clipboard.SetText("123\r\n153\r\n193");
				// button1 pastes the draws; the four rankings are cut to three, one per draw, and
				// lose their brackets.
				Click(form, "button1");
				Assert.Equal(new[] { "123", "153", "193" }, Lines(form, "kjData"));
				string bare = ranking.Replace("[", "").Replace("]", "");
				Assert.Equal(new[] { bare, bare, bare }, Lines(form, "sortsData"));
				// For each place, the draw's digit is looked up in that place's ranking and its
				// 1-based position is tallied. For example, tens digits 2, 5 and 9 sit at places
				// 8, 5 and 1 of 9876543210. Places are listed by count, then by text in descending
				// order, the order sortDataDealWith gives with is_xs unticked.
				Assert.Equal(new[] {
					"百位排序：2,9,8,7,6,5,4,3,10,1",
					"十位排序：8,5,1,9,7,6,4,3,2,10",
					"个位排序：9,8,7,6,5,4,3,2,10,1" }, Lines(form, "sortText"));
				form.Dispose();
			});
		}

		[Fact]
		public void PasteRankingsPairsThemWithTheDrawsAndShowsUnpositionedStatistics()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				C<TextBox>(form, "kjData").Text = "111\r\n122\r\n333";
				Clipboard.SetText("[0123456789]\r\n[0123456789]\r\n[0123456789]\r\n[9876543210]");
				Click(form, "button2");
				// button2 keeps as many rankings as there are draws, here three, and in this mode
				// the brackets stay.
				Assert.Equal(new[] { "[0123456789]", "[0123456789]", "[0123456789]" }, Lines(form, "sortsData"));
				// places: digit 1 -> 2 (four times), 3 -> 4 (three times), 2 -> 3 (twice)
				Assert.Equal(new[] { "排序：2,4,3,9,8,7,6,5,10,1" }, Lines(form, "sortText"));
				form.Dispose();
			});
		}

		[Fact]
		public void ExtractPicksTheSpecElementsPerDrawInBothModesCappedByQishu()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				C<TextBox>(form, "kjData").Text = "111\r\n122\r\n333";
				C<TextBox>(form, "sortsData").Text = "[5830129746]\r\n[0123456789]\r\n[9876543210]";
				// Commas and '|' both separate positions in unpositioned mode: positions 1, 3 and
				// 4 pick 5, 3, 0 from 5830129746 and 0, 2, 3 from 0123456789.
				C<TextBox>(form, "wshu").Text = "1,3|4";
				// qishu 2 keeps only the first two draws, so 333 gets no row.
				C<DomainUpDown>(form, "qishu").Text = "2";
				Click(form, "button3");
				Assert.Equal(new[] { "111=530", "122=023" }, Rows(form));

				C<RadioButton>(form, "dw").Checked = true;
				string ranking = "[0123456789]-[9876543210]-[5678901234]";
				C<TextBox>(form, "sortsData").Text = string.Join("\r\n", ranking, ranking, ranking);
				// In positioned mode the spec splits on '-' like the rankings. "1|2" takes places
				// 1 and 2 of the first group (01), "3" takes the third of the second group (7),
				// and "1,10" takes the first and tenth of the third group (5 and 4).
				C<TextBox>(form, "wshu").Text = "1|2-3-1,10";
				C<DomainUpDown>(form, "qishu").Text = "2000";
				Click(form, "button3");
				Assert.Equal(new[] { "111=01-7-54", "122=01-7-54", "333=01-7-54" }, Rows(form));

				// a ranking line without '-' is one group of its own
				C<TextBox>(form, "sortsData").Text = ranking + "\r\n[5830129746]";
				// The second draw takes "1|2" from its single group, giving 58; 333 has no ranking
				// line and gets no row.
				Click(form, "button3");
				Assert.Equal(new[] { "111=01-7-54", "122=58" }, Rows(form));
				form.Dispose();
			});
		}

		[Fact]
		public void CopyPutsTheRowsOnTheClipboardAndClearEmptiesTheBoxes()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				C<TextBox>(form, "kjData").Text = "111\r\n122";
				C<TextBox>(form, "sortsData").Text = "[5830129746]\r\n[0123456789]";
				C<TextBox>(form, "wshu").Text = "1,2";
				C<DomainUpDown>(form, "qishu").Text = "2000";
				Click(form, "button3");
				// button5 copies the extracted values, one per line.
				Click(form, "button5");
				Assert.Equal("58\r\n01", Clipboard.GetText());
				// button4 clears the three text boxes and the grid.
				Click(form, "button4");
				Assert.Equal("", C<TextBox>(form, "kjData").Text + C<TextBox>(form, "sortsData").Text + C<TextBox>(form, "wshu").Text);
				Assert.Empty(Rows(form));
				form.Dispose();
			});
		}

		[Fact]
		public void ClosingWritesTheSixInputsToTheSettingsFile()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				C<TextBox>(form, "kjData").Text = "111";
				C<TextBox>(form, "sortsData").Text = "[0123456789]";
				C<RadioButton>(form, "dw").Checked = true;
				C<DomainUpDown>(form, "qishu").Text = "7";
				C<TextBox>(form, "wshu").Text = "1|3";
				C<CheckBox>(form, "is_xs").Checked = true;
				// Close on a shown modeless form also disposes it, so no Dispose follows; the
				// checked dw is saved as "1".
				form.Close();
				Dictionary<string, string> saved = JsonConvert.DeserializeObject<Dictionary<string, string>>(File.ReadAllText(settingsFile));
				Assert.Equal(new Dictionary<string, string> {
					{ "kjData", "111" }, { "sortsData", "[0123456789]" }, { "dw", "1" },
					{ "qishu", "7" }, { "wshu", "1|3" }, { "is_xs", "1" } }, saved);
			});
		}

		[Fact]
		public void DealWithDataPairsRankingsWithDrawsByIndexAndDropsTheRest()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				// Splits both arguments on spaces and keeps one ranking per draw: two draws keep
				// "01-23" and "456", and the surplus "789" is dropped. When there are fewer
				// rankings than draws, they are kept as they are.
				Assert.Equal("01-23 456", form.dealWithData("12 34", "01-23 456 789"));
				Assert.Equal("01", form.dealWithData("12", "01"));
				Assert.Equal("01", form.dealWithData("12 34", "01"));
				form.Dispose();
			});
		}

		[Fact]
		public void SortDataDealWithOrdersByCountThenByPlaceTextAsIsXsSays()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				string[] places = { "4", "4", "7" };
				// Place 4 is counted twice and 7 once, and they are listed by count. The untallied
				// places 1 to 10 then follow in text order: ascending with "1", descending with
				// "0", which is why "10" sits next to "1".
				Assert.Equal("4,7,1,10,2,3,5,6,8,9", form.sortDataDealWith(places, "1"));
				Assert.Equal("4,7,9,8,6,5,3,2,10,1", form.sortDataDealWith(places, "0"));
				// A place outside 1 to 10 is still listed, giving eleven entries.
				Assert.Equal("0,9,8,7,6,5,4,3,2,10,1", form.sortDataDealWith(new[] { "0" }, "0"));
				// null gives an empty string.
				Assert.Equal("", form.sortDataDealWith(null, "0"));
				form.Dispose();
			});
		}

		// The helpers in filter.common are internal to filter.exe.
		static object Call(string type, string method, params object[] args)
		{
			// Creates the type with its parameterless constructor and calls the public method on
			// the new instance.
			Type t = typeof(Form1).Assembly.GetType("filter.common." + type);
			return t.GetMethod(method).Invoke(Activator.CreateInstance(t), args);
		}

		[Fact]
		public void SetFormControlsValFillsAListBoxThatGetFormControlsValReadsBack()
		{
			Sta(() =>
			{
				Form form = new Form();
				form.Controls.Add(new ListBox { Name = "gldata" });
				form.Show();
				// The trailing space is dropped on the way back.
				Call("filtercom", "setFormControlsVal", form, "gldata", "123 456 ");
				Assert.Equal("123 456", Call("filtercom", "getFormControlsVal", form, "gldata"));
				form.Dispose();
			});
		}

		[Fact]
		public void MoreSortsTalliesDataWithAnEmptyEntryAndNoData()
		{
			// An empty entry among the data is accepted; with no data the result is a two-element
			// array of nulls.
			string[] tally = (string[])Call("funclass", "moreSorts", new[] { "123", "" }, "0");
			Assert.StartsWith("===========2===========|胆码:321", tally[0]);
			Assert.Equal(new string[2], Call("funclass", "moreSorts", new string[0], "0"));
		}

		[Fact]
		public void InvertSelectionUnticksACellTickedByClicking()
		{
			Sta(() =>
			{
				Form form = new Form();
				TabControl tabs = new TabControl { Name = "tabs" };
				TabPage page = new TabPage();
				DataGridView grid = new DataGridView { AllowUserToAddRows = false };
				grid.Columns.Add(new DataGridViewCheckBoxColumn());
				page.Controls.Add(grid);
				tabs.TabPages.Add(page);
				form.Controls.Add(tabs);
				form.Show();
				// The rows start as true and "False"; the call flips both and stores them as the
				// strings "False" and "True".
				grid.Rows.Add(true);
				grid.Rows.Add("False");
				Call("funclass", "tabpageSelAllAnti", form, "tabs", "0");
				Assert.Equal(new object[] { "False", "True" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value).ToArray());
				form.Dispose();
			});
		}

		[Fact]
		public void GetWNamesTwoToFivePlacesHighestFirst()
		{
			Sta(() =>
			{
				Form1 form = Open(null);
				// Place names run highest first: getW(2) returns the last two of the five names,
				// and 6 gives null.
				Assert.Equal(new[] { "十位", "个位" }, form.getW(2));
				Assert.Equal(new[] { "万位", "千位", "百位", "十位", "个位" }, form.getW(5));
				Assert.Null(form.getW(6));
				form.Dispose();
			});
		}
	}
}
