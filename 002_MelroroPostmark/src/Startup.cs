/*
 * Starts one endless background thread per ISync, each running its sync, logging any escaping
 * exception and sleeping 30 seconds before the next pass. Static Run wires up the read-status and
 * send syncs for one connection string and returns once the threads have started.
 */
using System;
using System.Globalization;
using System.Threading;
using Melroro.Postmark.Interfaces;
using Melroro.Postmark.ReadEmailStatus;
using Melroro.Postmark.SendEmail;
using MelroroLibrary.Logging;

namespace Melroro.Postmark
{
    public class Startup
    {
        private readonly ISync[] _syncs;
        private readonly CultureInfo _culture;

        public Startup(ISync[] syncs)
        {
            _syncs = syncs;

            // The Swedish culture is applied to every sync thread, with user overrides of the
            // machine's settings disabled by the false argument.
            _culture = new CultureInfo("sv-SE", false);
        }

        private void Run()
        {
            foreach (var sync in _syncs)
            {
                new Thread(() =>
                {
                    while (true)
                    {
                        try
                        {
                            sync.Run();
                        }
                        catch (Exception e)
                        {
                            Log.Error(e, "rekylservice");
                        }
                        Thread.Sleep(TimeSpan.FromSeconds(30));
                    }
                })
                {
                    // Background threads do not keep the process alive, so the host must stay
                    // running after Run returns.
                    Priority = ThreadPriority.Normal,
                    CurrentCulture = _culture,
                    CurrentUICulture = _culture,
                    IsBackground = true
                }.Start();
            }
        }

        public static void Run(string dsn)
        {
            var startup = new Startup(new ISync[]
            {
                new ReadEmailStatusSync(dsn),
                new SendEmailSync(dsn)
            });

            startup.Run();
        }
    }
}
