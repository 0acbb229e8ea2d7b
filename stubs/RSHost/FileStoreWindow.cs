// Stand-in for the host's files explorer: lists the files of the file store, and dragging one drops
// comma-separated data "23,<path in the file store>" on an add-in (ControlForms' bookings grid fills
// its assignment letter from it).
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace RSHost
{
	public class FileStoreWindow : Form
	{
		readonly ListBox files = new ListBox { Dock = DockStyle.Fill };

		public FileStoreWindow(string fileStore)
		{
			Text = "Files";
			Width = 400;
			Height = 300;
			files.Items.AddRange(Directory.GetFiles(fileStore, "*", SearchOption.AllDirectories)
				.Select(f => f.Substring(fileStore.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '\\'))
				.OrderBy(f => f, StringComparer.OrdinalIgnoreCase).ToArray());
			files.MouseDown += (s, e) =>
			{
				int index = files.IndexFromPoint(e.Location);
				if (index < 0)
					return;
				var data = new DataObject();
				data.SetData(DataFormats.CommaSeparatedValue, "23," + files.Items[index]);
				files.DoDragDrop(data, DragDropEffects.Copy);
			};
			Controls.Add(files);
		}
	}
}
