/*
 * Saves workbooks to .xls files, loads them into fresh books and checks which sheets, values,
 * styles, column settings and merged ranges come back. A further test confirms that Load throws a
 * set message for each kind of file that is not an Excel workbook. Each test has its own temporary
 * folder, made in the constructor and deleted with its contents by Dispose, so file names can
 * repeat across tests.
 */
using System;
using System.Drawing;
using System.IO;
using OpenMcdf;
using Xunit;

// Mono's libgdiplus crashes when two threads measure text at once (C1XLBook does on creation).
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace C1.ZenraFen.Tests
{
	public class WorkbookFileTests : IDisposable
	{
		/// <summary>
		/// The GUID, formatted by "N" without hyphens, gives each instance its own folder; xUnit
		/// makes a new class instance for every test.
		/// </summary>
		readonly string _dir = Path.Combine(Path.GetTempPath(), "zenrafen-" + Guid.NewGuid().ToString("N"));

		public WorkbookFileTests() { Directory.CreateDirectory(_dir); }
		/// <summary>
		/// The recursive delete also removes the .xls files the test wrote.
		/// </summary>
		public void Dispose() { Directory.Delete(_dir, true); }

		[Fact]
		public void SaveAndLoadKeepSheetsValuesAndStyles()
		{
			string file = Path.Combine(_dir, "book.xls");
			C1XLBook book = new C1XLBook();
			// A new book already holds one sheet, which is why the loaded book counts two sheets
			// after Notes is added.
			XLSheet data = book.Sheets[0];
			data.Name = "Data";
			XLStyle head = new XLStyle(book);
			head.Font = new Font("Arial", 12, FontStyle.Bold);
			head.ForeColor = Color.Red;
			head.BackColor = Color.Yellow;
			head.AlignHorz = XLAlignHorzEnum.Center;
			head.AlignVert = XLAlignVertEnum.Center;
			data[0, 0].Value = "Name";
			data[0, 0].Style = head;
			// Non-Latin text checks that characters outside a single-byte code page survive the
			// round trip.
			data[1, 0].Value = "单价";
			data[1, 1].Value = 12.5;
			// An int goes in, but the loaded cell is compared with 7.0, a double.
			data[1, 2].Value = 7;
			data[1, 3].Value = true;
			data[1, 4].Value = new DateTime(2024, 3, 5);
			XLStyle date = new XLStyle(book);
			date.Format = "yyyy-MM-dd";
			data[1, 4].Style = date;
			// After loading, the width is only checked to fall within 2900 to 3100, which leaves
			// room for rounding on save or load.
			data.Columns[0].Width = 3000;
			// a column style past the cells of row 0
			XLStyle right = new XLStyle(book);
			right.AlignHorz = XLAlignHorzEnum.Right;
			data.Columns[6].Style = right;
			XLSheet notes = book.Sheets.Add("Notes");
			notes[2, 1].Value = "second sheet";
			book.Save(file);

			// Loading into a new book means that nothing kept in memory by the saved instance can
			// make the checks pass.
			C1XLBook back = new C1XLBook();
			back.Load(file);
			Assert.Equal(2, back.Sheets.Count);
			XLSheet d = back.Sheets["Data"];
			Assert.Equal("Name", d[0, 0].Value);
			Assert.Equal("单价", d[1, 0].Value);
			Assert.Equal(12.5, d[1, 1].Value);
			Assert.Equal(7.0, d[1, 2].Value);
			Assert.Equal(true, d[1, 3].Value);
			Assert.Equal(new DateTime(2024, 3, 5), d[1, 4].Value);
			XLStyle s = d[0, 0].Style;
			Assert.True(s.Font.Bold);
			Assert.Equal(12f, s.Font.Size);
			// Colours are compared by ARGB value because Color equality also weighs whether a
			// colour is named, so a loaded colour need not equal Color.Red even with the same
			// channels.
			Assert.Equal(Color.Red.ToArgb(), s.ForeColor.ToArgb());
			Assert.Equal(Color.Yellow.ToArgb(), s.BackColor.ToArgb());
			Assert.Equal(XLAlignHorzEnum.Center, s.AlignHorz);
			Assert.Equal(XLAlignVertEnum.Center, s.AlignVert);
			Assert.InRange(d.Columns[0].Width, 2900, 3100);
			Assert.Equal(XLAlignHorzEnum.Right, d.Columns[6].Style.AlignHorz);
			Assert.Equal("second sheet", back.Sheets["Notes"][2, 1].Value);
		}

		[Fact]
		public void HorizontalMergeIsNotEmptyAndSurvivesSaveAndLoad()
		{
			string file = Path.Combine(_dir, "merge.xls");
			C1XLBook book = new C1XLBook();
			book.Sheets[0][0, 0].Value = "title";
			// The expected range after loading, rows 0 to 0 and columns 0 to 2, reads these
			// arguments as first row, first column, row count and column count.
			book.Sheets[0].MergedCells.Add(0, 0, 1, 3);
			book.Save(file);

			C1XLBook back = new C1XLBook();
			back.Load(file);
			XLCellRange rng = back.Sheets[0].MergedCells[0];
			Assert.Equal(new[] { 0, 0, 0, 2 }, new[] { rng.RowFrom, rng.RowTo, rng.ColumnFrom, rng.ColumnTo });
			Assert.False(rng.IsEmpty);
			// A range built with no arguments counts as empty, unlike the loaded one-row merge.
			Assert.True(new XLCellRange().IsEmpty);
		}

		[Fact]
		public void LoadRejectsFilesThatAreNotExcelWorkbooks()
		{
			// not a compound file at all
			string text = Path.Combine(_dir, "text.xls");
			File.WriteAllText(text, "this is not a spreadsheet");
			Assert.Equal("Failed to open storage file.", Assert.Throws<ArgumentException>(() => new C1XLBook().Load(text)).Message);

			// a compound file without a Workbook stream
			string doc = Path.Combine(_dir, "doc.xls");
			// This is a valid compound file, so opening the storage succeeds, and the failure
			// comes later, when no Workbook stream can be opened.
			using (RootStorage root = RootStorage.Create(doc))
				root.CreateStream("WordDocument").Write(new byte[64], 0, 64);
			Assert.Equal("Failed to create stream.", Assert.Throws<ArgumentException>(() => new C1XLBook().Load(doc)).Message);

			// a Workbook stream of an older Excel (BIFF5 globals BOF)
			string old = Path.Combine(_dir, "old.xls");
			// The first 8 bytes are set and the other 12 stay zero; a 4-byte record header with a
			// length field of 16 fills the 20-byte buffer.
			byte[] bof = new byte[20];
			new byte[] { 0x09, 0x08, 16, 0, 0, 5, 5, 0 }.CopyTo(bof, 0);
			using (RootStorage root = RootStorage.Create(old))
				root.CreateStream("Workbook").Write(bof, 0, bof.Length);
			// Unlike the two storage failures, which throw ArgumentException, a wrong format
			// throws ApplicationException.
			Assert.Equal("Invalid File Format.", Assert.Throws<ApplicationException>(() => new C1XLBook().Load(old)).Message);
		}
	}
}
