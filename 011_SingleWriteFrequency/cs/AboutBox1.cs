using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// The about box that the Info button opens: the program's name and version, and OK.
/// </summary>
class AboutBox1 : Form
{
	public AboutBox1()
	{
		AssemblyName program = Assembly.GetExecutingAssembly().GetName();
		Label labelProduct = new Label();
		Button btnOK = new Button();
		Name = "AboutBox1";
		Text = "About " + program.Name;
		FormBorderStyle = FormBorderStyle.FixedDialog;
		ClientSize = new Size(320, 90);
		labelProduct.SetBounds(12, 12, 296, 40);
		labelProduct.Text = program.Name + "\nVersion " + program.Version;
		btnOK.SetBounds(233, 58, 75, 23);
		btnOK.Name = "btnOK";
		btnOK.Text = "OK";
		btnOK.DialogResult = DialogResult.OK;
		AcceptButton = btnOK;
		Controls.Add(labelProduct);
		Controls.Add(btnOK);
	}
}
