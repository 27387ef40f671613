// Stand-in for AjaxControlToolkit's MaskedEditValidator (not served by any registry):
// a validator that checks its ControlToValidate against the mask of its MaskedEditExtender
// (ControlExtender) and, for the time, date and number mask types, that the text is such a value.
using System;
using System.Globalization;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class MaskedEditValidator : BaseValidator
    {
        public MaskedEditValidator()
        {
            // Client script is switched off, so this stub checks the text only on the server when
            // the page validates; the toolkit's own validator also checks it in the browser.
            EnableClientScript = false;
        }

        public string ControlExtender
        {
            get { return (string)ViewState["ControlExtender"] ?? string.Empty; }
            set { ViewState["ControlExtender"] = value; }
        }

        public bool IsValidEmpty
        {
            get { return (bool?)ViewState["IsValidEmpty"] ?? true; }
            set { ViewState["IsValidEmpty"] = value; }
        }

        public string EmptyValueMessage
        {
            get { return (string)ViewState["EmptyValueMessage"] ?? string.Empty; }
            set { ViewState["EmptyValueMessage"] = value; }
        }

        public string InvalidValueMessage
        {
            get { return (string)ViewState["InvalidValueMessage"] ?? string.Empty; }
            set { ViewState["InvalidValueMessage"] = value; }
        }

        protected override bool EvaluateIsValid()
        {
            var text = GetControlValidationValue(ControlToValidate) ?? string.Empty;
            if (text.Trim().Length == 0)
            {
                if (IsValidEmpty)
                    return true;
                ShowMessage(EmptyValueMessage);
                return false;
            }

            var extender = (NamingContainer ?? Page).FindControl(ControlExtender) as MaskedEditExtender;
            if (extender == null)
                throw new InvalidOperationException(string.Format("The ControlExtender of '{0}' is not a MaskedEditExtender: '{1}'.", ID, ControlExtender));

            if (!extender.Matches(text) || !IsValue(text, extender.MaskType))
            {
                ShowMessage(InvalidValueMessage);
                return false;
            }
            return true;
        }

        private static bool IsValue(string text, MaskedEditType type)
        {
            DateTime date;
            double number;
            TimeSpan time;
            switch (type)
            {
                case MaskedEditType.Time:
                    return TimeSpan.TryParse(text, CultureInfo.InvariantCulture, out time) && time.TotalHours < 24 && time >= TimeSpan.Zero;
                case MaskedEditType.Date:
                case MaskedEditType.DateTime:
                    return DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date);
                case MaskedEditType.Number:
                    return double.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out number);
                default:
                    return true;
            }
        }

        private void ShowMessage(string message)
        {
            if (!string.IsNullOrEmpty(message))
                ErrorMessage = message;
        }
    }
}
