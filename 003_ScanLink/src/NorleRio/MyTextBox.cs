using System.Windows.Forms;

namespace NorleRio
{
	/// <summary>
	/// The text box that the designers place; Keypop opens its keyboard when one is tapped.
	/// </summary>
	public class MyTextBox : TextBox
	{
	}
}
