/*
 * Lays out a labeled input row as a two-column table, with a caption panel on the left and a
 * capture panel on the right. A subclass passes its manager to the constructor, builds its own
 * input control and then hands that control over through SpecificCaptureControl. The caption's
 * width and visibility are set separately.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Torvozo.Helpers;

namespace Torvozo.PresentationLayer
{
  public class ControlBaseCapture : UserControl
  {
    private bool _specificDisplayTextVisible = true;
    private IBaseControlManager _manager;
    private Control _specificCaptureControl;

    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.TableLayoutPanel baseTableLayoutPanel;
    private System.Windows.Forms.Panel basePanelLabel;
    private System.Windows.Forms.Panel basePanelCapture;
    protected System.Windows.Forms.Label baseLabelText;

    public ControlBaseCapture()
      : this(null)
    {
    }

    public ControlBaseCapture(IBaseControlManager manager)
    {
      // This runs first so the panels exist before a subclass assigns SpecificCaptureControl.
      InitializeComponent();

      Manager = manager;
    }

    public IBaseControlManager Manager
    {
      get
      {
        return _manager;
      }
      set
      {
        _manager = value;
      }
    }

    [DefaultValue(null)]
    [Browsable(true)]
    public virtual Control SpecificCaptureControl
    {
      get
      {
        return _specificCaptureControl;
      }
      set
      {
        if (this.SpecificCaptureControl != value)
        {
          // The old control is removed only if it is still inside the capture panel. A null value
          // just empties the slot.
          if ((this.SpecificCaptureControl != null) && (this.basePanelCapture.Contains(this.SpecificCaptureControl)))
          {
            this.basePanelCapture.Controls.Remove(this.SpecificCaptureControl);
          }

          _specificCaptureControl = value;

          if (this.SpecificCaptureControl != null)
          {
            // Layout is suspended around the add so the panel recalculates once, and PerformLayout
            // then applies the result.
            this.basePanelCapture.SuspendLayout();
            this.basePanelCapture.Controls.Add(this.SpecificCaptureControl);
            this.basePanelCapture.ResumeLayout(false);
            this.basePanelCapture.PerformLayout();
          }
        }
      }
    }

    [DefaultValue(true)]
    [Browsable(true)]
    public virtual bool SpecificDisplayTextVisible
    {
      get
      {
        return _specificDisplayTextVisible;
      }
      set
      {
        if (this.SpecificDisplayTextVisible != value)
        {
          _specificDisplayTextVisible = value;

          this.basePanelLabel.Visible = this.SpecificDisplayTextVisible;
        }
      }
    }

    [DefaultValue(true)]
    public virtual int SpecificTextWidth
    {
      get
      {
        return this.basePanelLabel.Width;
      }
      set
      {
        // Pins the caption column to an exact width by making its maximum, minimum and current
        // sizes equal. The height keeps whatever maximum height was already set.
        this.basePanelLabel.MaximumSize = new Size(value, this.basePanelLabel.MaximumSize.Height);
        this.basePanelLabel.MinimumSize = this.basePanelLabel.MaximumSize;
        this.basePanelLabel.Size = this.basePanelLabel.MaximumSize;
      }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }

      base.Dispose(disposing);

      this.Manager = null;
    }

    /// <summary>
    /// Builds a one-row table whose first column sizes to the caption panel and whose second column
    /// takes all remaining width for the capture panel.
    /// </summary>
    private void InitializeComponent()
    {
      this.baseTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.basePanelLabel = new System.Windows.Forms.Panel();
      this.baseLabelText = new System.Windows.Forms.Label();
      this.basePanelCapture = new System.Windows.Forms.Panel();
      this.baseTableLayoutPanel.SuspendLayout();
      this.basePanelLabel.SuspendLayout();
      this.SuspendLayout();
      //
      // baseTableLayoutPanel
      //
      this.baseTableLayoutPanel.AutoSize = true;
      this.baseTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.baseTableLayoutPanel.ColumnCount = 2;
      this.baseTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
      this.baseTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.baseTableLayoutPanel.Controls.Add(this.basePanelLabel, 0, 0);
      this.baseTableLayoutPanel.Controls.Add(this.basePanelCapture, 1, 0);
      this.baseTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.baseTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this.baseTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
      this.baseTableLayoutPanel.Name = "baseTableLayoutPanel";
      this.baseTableLayoutPanel.RowCount = 1;
      this.baseTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.baseTableLayoutPanel.Size = new System.Drawing.Size(93, 23);
      this.baseTableLayoutPanel.TabIndex = 0;
      //
      // basePanelLabel
      //
      this.basePanelLabel.AutoSize = true;
      this.basePanelLabel.Controls.Add(this.baseLabelText);
      this.basePanelLabel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.basePanelLabel.Location = new System.Drawing.Point(0, 0);
      this.basePanelLabel.Margin = new System.Windows.Forms.Padding(0);
      this.basePanelLabel.Name = "basePanelLabel";
      this.basePanelLabel.Size = new System.Drawing.Size(34, 23);
      this.basePanelLabel.TabIndex = 1;
      //
      // baseLabelText
      //
      this.baseLabelText.AutoSize = true;
      this.baseLabelText.Location = new System.Drawing.Point(3, 3);
      this.baseLabelText.Name = "baseLabelText";
      this.baseLabelText.Size = new System.Drawing.Size(28, 13);
      this.baseLabelText.TabIndex = 0;
      this.baseLabelText.Text = "Text";
      //
      // basePanelCapture
      //
      this.basePanelCapture.AutoSize = true;
      this.basePanelCapture.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.basePanelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
      this.basePanelCapture.Location = new System.Drawing.Point(34, 0);
      this.basePanelCapture.Margin = new System.Windows.Forms.Padding(0);
      this.basePanelCapture.Name = "basePanelCapture";
      this.basePanelCapture.Size = new System.Drawing.Size(59, 23);
      this.basePanelCapture.TabIndex = 2;
      //
      // ControlBaseCapture
      //
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
      this.Controls.Add(this.baseTableLayoutPanel);
      this.MinimumSize = new System.Drawing.Size(15, 15);
      this.Name = "ControlBaseCapture";
      this.Size = new System.Drawing.Size(93, 23);
      this.baseTableLayoutPanel.ResumeLayout(false);
      this.baseTableLayoutPanel.PerformLayout();
      this.basePanelLabel.ResumeLayout(false);
      this.basePanelLabel.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
