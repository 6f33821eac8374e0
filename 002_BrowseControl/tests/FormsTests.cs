/*
 * Creates every non-abstract Form subclass in the console's assembly, one theory case each in name
 * order, and checks that its constructor runs and the form disposes without throwing.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace BrowseControl.Tests
{
    public class FormsTests
    {
        /// <summary>Every form of the console; each one's designer code loads its .resx resources.</summary>
        public static TheoryData<Type> Forms()
        {
            var data = new TheoryData<Type>();
            foreach (var t in typeof(frmBrowseControl).Assembly.GetTypes()
                .Where(t => t.IsSubclassOf(typeof(Form)) && !t.IsAbstract).OrderBy(t => t.Name))
                data.Add(t);
            return data;
        }

        [Theory]
        [MemberData(nameof(Forms))]
        public void FormCanBeConstructed(Type form)
        {
            // The using block disposes each new instance right away.
            using ((Form)Activator.CreateInstance(form)) { }
        }
    }
}
