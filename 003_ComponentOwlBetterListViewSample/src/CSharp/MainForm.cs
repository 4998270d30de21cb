/*
 * Main form for the C# samples; its attribute supplies the title and language label, and the empty
 * constructor adds nothing beyond SamplesForm.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[ComponentOwl.Samples.SamplesForm("Better ListView",false,"C#",
		"http://www.productvendor.example/better-listview",
		"Learn more about Better ListView on productvendor.example and our blog.")]
	public sealed class MainForm : ComponentOwl.Samples.SamplesForm
	{
		#region Constructors

		public MainForm()
		{
		}

		#endregion
	}
}
