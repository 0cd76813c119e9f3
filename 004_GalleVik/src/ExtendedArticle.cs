/*
 * Builds an article subclass from an existing article by copying every property value through
 * reflection. It adds a str_unit string property that starts as null.
 */
using JalraTor.EntityFramework;
using System.Reflection;

namespace GalleVik
{
    public class ExtendedArticle : article
    {
        public ExtendedArticle(article baseClass)
        {

            PropertyInfo[] pProps = baseClass.GetType().GetProperties();

            //Loops the list
            foreach (PropertyInfo pInfo in pProps)
            {
                this.GetType().GetProperty(pInfo.Name).SetValue(this, pInfo.GetValue(baseClass));
            }
        }

        public string str_unit { get; set; }

    }
}
