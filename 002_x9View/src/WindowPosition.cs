using System;
using System.Windows.Forms;
using System.Drawing;

namespace x9View
{
    public class WindowPosition
    {
        public Point m_location;

        public FormWindowState m_state;

        public Size m_size;

        public int m_hSep;
        public int m_vSep;

        /// <summary>
        /// Defaults are all zero with a minimized state until Read succeeds.
        /// </summary>
        public WindowPosition()
        {
            m_location = new Point( 0 , 0 ); //Initilize location
            m_state = FormWindowState.Minimized; //Initilize form window state
            m_size = new Size( 0 , 0 ); //Initilize size
            m_hSep = 0; //Horizontal separator hard distance
            m_vSep = 0; //Vertical separator hard distance
        }//public WindowPosition()

        public bool Read(AppRegistry appReg)
        {
            bool b;
            
            b = false;

            try
            {
                // Any missing or unparsable value throws and is caught below, so Read returns true
                // only when all seven values were read; earlier fields may already be overwritten
                // when it returns false.
                m_state = (FormWindowState)Enum.Parse(typeof(FormWindowState), (string)appReg.GetValue("State"));
                m_location.X = (int)appReg.GetValue("Location.X");
                m_location.Y = (int)appReg.GetValue("Location.Y");
                m_size.Height = (int)appReg.GetValue("Size.H");
                m_size.Width = (int)appReg.GetValue("Size.W");
                m_hSep = (int)appReg.GetValue("hSep");
                m_vSep = (int)appReg.GetValue("vSep");

                b = true;
            } //try
            catch (Exception)
            { //There is no registry entries associated with this nah. Nothing to worry about
            } //catch (Exception)

            // False tells the caller to fall back to default placement, as on first open.
            return b;
        }//public bool Read(AppRegistry appReg)

        public void Write(AppRegistry appReg)
        {
            // The state is passed as the enum value; Read parses it back from a string with
            // Enum.Parse, so the store must keep its name text.
            appReg.SetValue("State", m_state);
            appReg.SetValue("Location.X", m_location.X);
            appReg.SetValue("Location.Y", m_location.Y);
            appReg.SetValue("Size.W", m_size.Width);
            appReg.SetValue("Size.H", m_size.Height);
            appReg.SetValue("hSep", m_hSep);
            appReg.SetValue("vSep", m_vSep);
        }//public void Write(AppRegistry appReg)
    }//public class WindowPosition
}//namespace x9View
