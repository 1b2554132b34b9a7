// Stand-in for the VB6 control arrays of Microsoft.VisualBasic.Compatibility.VB6 (LabelArray,
// CheckBoxArray, RadioButtonArray): controls kept by their VB6 Index, events of every member
// raised by the array with the member as sender.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public abstract class BaseControlArray : Component, ISupportInitialize
    {
        protected readonly SortedDictionary<short, Control> controls = new SortedDictionary<short, Control>();

        protected BaseControlArray() { }

        protected BaseControlArray(IContainer Container)
        {
            Container?.Add(this);
        }

        public void SetIndex(Control o, short Index)
        {
            foreach (var pair in controls)
                if (pair.Value == o) { controls.Remove(pair.Key); break; }
            controls[Index] = o;
            HookUpControlEvents(o);
        }

        public short GetIndex(Control o)
        {
            foreach (var pair in controls)
                if (pair.Value == o) return pair.Key;
            return -1;
        }

        public short LBound()
        {
            foreach (var key in controls.Keys) return key;
            return 0;
        }

        public short UBound()
        {
            short last = -1;
            foreach (var key in controls.Keys) last = key;
            return last;
        }

        public short Count()
        {
            return (short)controls.Count;
        }

        protected Control BaseGetItem(short Index)
        {
            return controls[Index];
        }

        protected abstract void HookUpControlEvents(Control o);

        public void BeginInit() { }

        public void EndInit() { }
    }

    public class LabelArray : BaseControlArray
    {
        public LabelArray() { }

        public LabelArray(IContainer Container) : base(Container) { }

        public Label this[short Index] => (Label)BaseGetItem(Index);

        protected override void HookUpControlEvents(Control o) { }
    }

    public class CheckBoxArray : BaseControlArray
    {
        public event EventHandler CheckStateChanged;

        public CheckBoxArray() { }

        public CheckBoxArray(IContainer Container) : base(Container) { }

        public CheckBox this[short Index] => (CheckBox)BaseGetItem(Index);

        protected override void HookUpControlEvents(Control o)
        {
            ((CheckBox)o).CheckStateChanged += (s, e) => CheckStateChanged?.Invoke(s, e);
        }
    }

    public class RadioButtonArray : BaseControlArray
    {
        public event EventHandler CheckedChanged;

        public RadioButtonArray() { }

        public RadioButtonArray(IContainer Container) : base(Container) { }

        public RadioButton this[short Index] => (RadioButton)BaseGetItem(Index);

        protected override void HookUpControlEvents(Control o)
        {
            ((RadioButton)o).CheckedChanged += (s, e) => CheckedChanged?.Invoke(s, e);
        }
    }
}
