/*
 * Describes a sample as three Windows Forms controls plus hooks for being displayed and hidden.
 */
using System.Windows.Forms;

namespace ComponentOwl.Samples {
    public interface ISampleControl {
        Control Component { get; }

        Control ContentControl { get; }

        Control OptionsControl { get; }

        void OnDisplayed();

        void OnHidden();
    }
}
