using System;
using System.ComponentModel;

namespace Evdavik.BaseCtrl
{
    /// <summary>
    ///     special button containing a data field
    /// </summary>
    /// <typeparam name="T">Type of Datafield</typeparam>
    public class DataButton<T> : System.Windows.Forms.Button
    {
        /// <summary>
        /// Any value of type T that the caller wants carried with the button; the button never
        /// reads it.
        /// </summary>
        private T m_data;

        public DataButton()
        {
            //This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Disposes the designer container along with the button.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        //Required by the Windows.Forms Class Composition Designer
        private System.ComponentModel.IContainer components;

        //NOTE: The following procedure is required by the Windows.Forms Class Composition Designer
        //It can be modified using the Windows.Forms Class Composition Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }


        /// <summary>
        ///     Data stored with the button
        /// </summary>
        public T data
        {
            // The button never uses this value itself; the caller sets it and reads it back in its
            // click handling.
            get { return m_data; }
            set {  m_data = value; }
        }
    }
}
