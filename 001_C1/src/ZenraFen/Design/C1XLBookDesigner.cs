/*
 * Adds a design-time verb to the component's designer that shows an about box for the component
 * being designed.
 */
using System;
using System.Text;
using System.ComponentModel.Design;
using System.ComponentModel;

namespace C1.ZenraFen.Design
{
    internal class C1XLBookDesigner : ComponentDesigner
    {
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);
            // The verb's label is looked up through the localizer, and the click handler passes
            // the designed component to the about box.
            Verbs.Add(new DesignerVerb(C1.Util.Localization.C1Localizer.GetString("About C1XLBook..."), ShowAboutBox));
        }

        private void ShowAboutBox(object sender, EventArgs e)
        {
            C1.Win.ProviderInfo.ShowAboutBox(Component);
        }
    }
}
