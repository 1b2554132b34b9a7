using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.Application
{
    /// <summary>
    /// One page of an additional data window: its texts and image, the control it shows, and
    /// the validation of the values captured in it.
    /// </summary>
    public interface IAdditionalData : INotifyPropertyChanged, IDisposable
    {
        Icon Icon { get; }
        string Title { get; }
        string ControlHeader { get; }
        Image DefinitionImage { get; }
        string DefinitionText { get; }
        Control Control { get; }
        bool ControlMustBeShow { get; }
        bool FirstPresentation { get; set; }
        bool Modified { get; set; }
        bool IsMandatoryDataFilled { get; }

        event ValueChangedEventHandler ValueChanged;

        void CreateControl();
        bool ValidateValues();
    }
}
