using System.Windows.Forms;
using velvatix;
using velvatix.BO;
using velvatix.BO.HR;
using velvatix.Helper;
using velvatix.Helper.Context;
using velvatix.UI;
using Csla;
using ComponentFactory.Krypton.Toolkit;
namespace velvatix.UI.HR
{
    public partial class EMPUI : UIGenPart
    {
        private void HideNonUsedLabels()
        {
            if (velvatixContext.DebugMode)
            {
                return;
            }
            else
            {
                var labelToFieldLookup = SatResourceProxy.UserVocabulary();


                var boTypeCode = "EMP";



                bool visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc0Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc0Label.Name));
                EmpDesc0KryptonTextBox.Visible = visible;
                EmpDesc0Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc1Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc1Label.Name));
                EmpDesc1KryptonTextBox.Visible = visible;
                EmpDesc1Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc2Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc2Label.Name));
                EmpDesc2KryptonTextBox.Visible = visible;
                EmpDesc2Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc3Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc3Label.Name));
                EmpDesc3KryptonTextBox.Visible = visible;
                EmpDesc3Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc4Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc4Label.Name));
                EmpDesc4KryptonTextBox.Visible = visible;
                EmpDesc4Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc5Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc5Label.Name));
                EmpDesc5KryptonTextBox.Visible = visible;
                EmpDesc5Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc6Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc6Label.Name));
                EmpDesc6KryptonTextBox.Visible = visible;
                EmpDesc6Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc7Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc7Label.Name));
                EmpDesc7KryptonTextBox.Visible = visible;
                EmpDesc7Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc8Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc8Label.Name));
                EmpDesc8KryptonTextBox.Visible = visible;
                EmpDesc8Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDesc9Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDesc9Label.Name));
                EmpDesc9KryptonTextBox.Visible = visible;
                EmpDesc9Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpNote1Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpNote1Label.Name));
                EmpNote1KryptonTextBox.Visible = visible;
                EmpNote1Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpNote2Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpNote2Label.Name));
                EmpNote2KryptonTextBox.Visible = visible;
                EmpNote2Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpNote3Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpNote3Label.Name));
                EmpNote3KryptonTextBox.Visible = visible;
                EmpNote3Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpNote4Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpNote4Label.Name));
                EmpNote4KryptonTextBox.Visible = visible;
                EmpNote4Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpNote5Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpNote5Label.Name));
                EmpNote5KryptonTextBox.Visible = visible;
                EmpNote5Label.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDate0Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDate0Label.Name));
                EmpDate0KryptonTextBox.Visible = visible;
                EmpDate0Label.Visible = visible;
                EMPLink0.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpPeriod0Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpPeriod0Label.Name));
                EmpPeriod0KryptonTextBox.Visible = visible;
                EmpPeriod0Label.Visible = visible;
                PeriodLink0.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDate1Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDate1Label.Name));
                EmpDate1KryptonTextBox.Visible = visible;
                EmpDate1Label.Visible = visible;
                EMPLink1.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpPeriod1Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpPeriod1Label.Name));
                EmpPeriod1KryptonTextBox.Visible = visible;
                EmpPeriod1Label.Visible = visible;
                PeriodLink1.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDate2Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDate2Label.Name));
                EmpDate2KryptonTextBox.Visible = visible;
                EmpDate2Label.Visible = visible;
                EMPLink2.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpPeriod2Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpPeriod2Label.Name));
                EmpPeriod2KryptonTextBox.Visible = visible;
                EmpPeriod2Label.Visible = visible;
                PeriodLink2.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDate3Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDate3Label.Name));
                EmpDate3KryptonTextBox.Visible = visible;
                EmpDate3Label.Visible = visible;
                EMPLink3.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpPeriod3Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpPeriod3Label.Name));
                EmpPeriod3KryptonTextBox.Visible = visible;
                EmpPeriod3Label.Visible = visible;
                PeriodLink3.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpDate4Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpDate4Label.Name));
                EmpDate4KryptonTextBox.Visible = visible;
                EmpDate4Label.Visible = visible;
                EMPLink4.Visible = visible;

                visible = labelToFieldLookup.ContainsKey(spcExtensions.RemoveSuffixOfControl(EmpPeriod4Label.Name)) | labelToFieldLookup.ContainsKey(boTypeCode + "." + spcExtensions.RemoveSuffixOfControl(EmpPeriod4Label.Name));
                EmpPeriod4KryptonTextBox.Visible = visible;
                EmpPeriod4Label.Visible = visible;
                PeriodLink4.Visible = visible;
            }
        }

        private static bool IsHiredWithoutEmplCode(CDDInfo _cdd)
        {
            return _cdd.Hired && string.IsNullOrEmpty(_cdd.EmplCode);
        }
    }
}
