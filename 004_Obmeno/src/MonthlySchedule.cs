// MonthlySchedule.cs
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Krypton.Toolkit;
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Enums;

namespace Obmeno;

public partial class MonthlySchedule : UserControl
{
    /// <summary>
    /// While true, SetMonthsText and SetDaysText return without changing the drop-button captions.
    /// </summary>
    private bool m_bIniting = false;

    public MonthlySchedule() {
        InitializeComponent();
    }

    /// <summary>
    /// Fills both context menus, which are empty in the designer. Each call appends another full
    /// set of items, so call it once before reading or setting MonthsOfYear or DaysOfMonth.
    /// </summary>
    public void Initialize() {
        m_bIniting = true;

        // Init the months
        foreach (MonthsOfYearEnum monthEnum in Enum.GetValues(typeof(MonthsOfYearEnum))) {
            // Only None is skipped, so an All value in the enum gets its own checkbox item
            // alongside the individual months.
            if (monthEnum == MonthsOfYearEnum.None)
                continue;
            
            var mnu = new KryptonContextMenuCheckBox() {
                Text = Enum.GetName(typeof(MonthsOfYearEnum), monthEnum),
                Tag = monthEnum,
                AutoCheck = true,
                AutoClose = false
            };
            
            mnu.CheckedChanged += SetMonthsText;
            kcmnuMonths.Items.Add(mnu);
        }

        // Init the days
        for (int day = 1; day <= 31; day++) {
            var mnu = new KryptonContextMenuCheckBox() {
                Text = day.ToString(),
                Tag = day,
                AutoCheck = true,
                AutoClose = false
            };

            mnu.CheckedChanged += SetDaysText;
            kcmuDays.Items.Add(mnu);

            // Adds a vertical separator after days 10, 20 and 30, so the days menu holds 31
            // checkboxes plus 3 separators. DaysOfMonth therefore filters items by type.
            if ((day % 10) == 0) {
                var sep = new KryptonContextMenuSeparator() { Horizontal = false };
                kcmuDays.Items.Add(sep);
            }
        }

        m_bIniting = false;
    }

    private void SetMonthsText(object? sender, EventArgs e) {
        if (m_bIniting == false) {
            string sText = string.Empty;
            var months = MonthsOfYear;

            // With nothing checked, the caption reads "No Selection". Otherwise each checked month
            // adds the first three letters of its enum name, comma-joined. When every bit of All
            // is present, "Every Month" is assigned as the loop reaches All, replacing whatever
            // had been built before it.
            if (months == MonthsOfYearEnum.None)
                sText = "No Selection";
            else {
                foreach (MonthsOfYearEnum monthEnum in Enum.GetValues(typeof(MonthsOfYearEnum))) {
                    if (monthEnum == MonthsOfYearEnum.None)
                        continue;
                    else if (monthEnum == MonthsOfYearEnum.All) {
                        if (months.HasFlag(MonthsOfYearEnum.All))
                            sText = "Every Month";
                    }
                    else {
                        if (months.HasFlag(monthEnum)) {
                            if (!string.IsNullOrEmpty(sText))
                                sText += ",";
                            
                            sText += Enum.GetName(typeof(MonthsOfYearEnum), monthEnum).Substring(0, 3);
                        }
                    }
                }
            }

            kdbMonths.Text = sText;
        }
    }

    private void SetDaysText(object? sender, EventArgs e) {
        if (m_bIniting == false) {
            string sText;
            var days = DaysOfMonth;

            // All 31 days checked gives "Every Day". Any other non-empty set is formatted by
            // AsCommaSeparated, and a null result becomes an empty caption.
            if (days.Count() == 0)
                sText = "No Selection";
            else if (days.Count() == 31)
                sText = "Every Day";
            else {
                sText = days.AsCommaSeparated() ?? string.Empty;
            }

            kdbDays.Text = sText;
        }
    }

    public MonthsOfYearEnum MonthsOfYear {
        get {
            MonthsOfYearEnum mnths = MonthsOfYearEnum.None;

            // A direct cast is used here because this menu holds only checkboxes. A checked All
            // item resets the accumulated flags to All, and any months checked after it are OR-ed
            // back in.
            for (int i = 0; i <= (kcmnuMonths.Items.Count - 1); i++) {
                var mnu = (KryptonContextMenuCheckBox)kcmnuMonths.Items[i];
                if (mnu.Checked) {
                    MonthsOfYearEnum mEnum = (MonthsOfYearEnum)mnu.Tag;
                    if (mEnum == MonthsOfYearEnum.All)
                        mnths = MonthsOfYearEnum.All;
                    else
                        mnths |= mEnum;
                }
            }

            return mnths;
        }

        set {
            // When value contains All, only the All checkbox is checked; the individual month
            // checkboxes keep their current state.
            if (value.HasFlag(MonthsOfYearEnum.All)) {
                var allMnu = kcmnuMonths.Items.Cast<KryptonContextMenuCheckBox>().FirstOrDefault(m => (MonthsOfYearEnum)m.Tag == MonthsOfYearEnum.All);
                if (allMnu != null)
                    allMnu.Checked = true;
            }
            else {
                // Set the individual months
                var allItem = kcmnuMonths.Items.Cast<KryptonContextMenuCheckBox>().FirstOrDefault(m => (MonthsOfYearEnum)m.Tag == MonthsOfYearEnum.All);
                if (allItem != null)
                    allItem.Checked = false;
                // Each month checkbox is set to whether value has its flag, so months absent from
                // value are unchecked.
                foreach (var mnu in kcmnuMonths.Items.Cast<KryptonContextMenuCheckBox>().Where(m => (MonthsOfYearEnum)m.Tag != MonthsOfYearEnum.All)) {
                    MonthsOfYearEnum mEnum = (MonthsOfYearEnum)mnu.Tag;
                    mnu.Checked = value.HasFlag(mEnum);
                }
            }

            // Refreshes the caption even when no checkbox changed state and so no CheckedChanged
            // event fired; the null arguments are unused by the handler.
            SetMonthsText(null, null);
        }
    }

    public int[] DaysOfMonth {
        get {
            List<int> days = new();

            foreach (var item in kcmuDays.Items) {
                if (item is KryptonContextMenuCheckBox mnu) {
                    if (mnu.Checked) {
                        var day = (int)mnu.Tag;
                        days.Add(day);
                    }
                }
            }

            return days.ToArray();
        }

        set {
            // Set individual days
            foreach (var item in kcmuDays.Items) {
                if (item is KryptonContextMenuCheckBox mnu) {
                    // Days missing from value are unchecked, and numbers outside 1–31 match no
                    // item and have no effect.
                    mnu.Checked = value.Contains((int)mnu.Tag);
                }
            }

            SetDaysText(null, null);
        }
    }
}
