/*
 * Starts the filter program with visual styles and GDI text rendering, then runs Form1 until it
 * closes.
 */
using System;
using System.Windows.Forms;
namespace search
{
	static class Program
	{
		/// <summary>
		/// 程序入口
		/// </summary>
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new Form1());
		}
	}
}
