/*
 * Edits a duration as whole days, hours and minutes, reading it back from the three spinners.
 */
namespace Obmeno
{
    public partial class MasterAgeEditor
    {

        private TimeSpan m_tsValue = new TimeSpan();

        public MasterAgeEditor()
        {
            InitializeComponent();
        }

        public TimeSpan Value
        {
            get
            {
                // Each spinner value is rounded to an int and seconds are dropped, so setting
                // 1.02:03:45 reads back as 1.02:03:00.
                m_tsValue = new TimeSpan((int)Math.Round(knudDays.Value), (int)Math.Round(knudHours.Value), (int)Math.Round(knudMinutes.Value), 0);
                return m_tsValue;

            }
            set
            {
                m_tsValue = value;
                knudDays.Value = m_tsValue.Days;
                knudHours.Value = m_tsValue.Hours;
                knudMinutes.Value = m_tsValue.Minutes;
            }
        }
    }
}
