using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Pririro.Fiscal.ECF;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PririroFiscal.Tests
{
    /// <summary>
    /// Starts the fiscal-printer stand-in (stubs/ecf-printer) in a temporary folder, makes that
    /// folder the current one and points PririroFiscal.xml at the stand-in's port, so
    /// ImpressoraFiscal.Construir() builds the printer as the programs do.
    /// </summary>
    public sealed class ImpressoraStandIn : IDisposable
    {
        public readonly string Pasta;
        public readonly ImpressoraFiscal Impressora;
        private readonly string log;
        private readonly string inicioImpressora;
        private int pid;

        public ImpressoraStandIn()
        {
            Pasta = Path.Combine(Path.GetTempPath(), "pririro-fiscal-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Pasta);
            string raiz = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(raiz, "stubs/ecf-printer/start.sh")))
                raiz = Path.GetDirectoryName(raiz.TrimEnd('/'));
            inicioImpressora = Path.Combine(raiz, "stubs/ecf-printer/start.sh");
            string porta = Iniciar();
            log = Path.Combine(Pasta, "comandos.log");

            Environment.CurrentDirectory = Pasta;
            File.WriteAllText("PririroFiscal.xml",
                "<PririroFiscal><Configuracao><Porta>" + porta + "</Porta></Configuracao></PririroFiscal>");
            Impressora = ImpressoraFiscal.Construir();
        }

        private string Iniciar()
        {
            var inicio = new ProcessStartInfo("bash", "\"" + inicioImpressora + "\" \"" + Pasta + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
            string porta;
            using (var processo = Process.Start(inicio))
            {
                porta = processo.StandardOutput.ReadToEnd().Trim();
                processo.WaitForExit();
            }
            pid = int.Parse(File.ReadAllText(Path.Combine(Pasta, "printer.pid")).Trim());
            return porta;
        }

        /// <summary>A new printer on the same port: no memory, no receipt the library kept open.</summary>
        public void NovaImpressora()
        {
            try { Process.GetProcessById(pid).Kill(); } catch (ArgumentException) { }
            foreach (var arquivo in new[] { "memoria.json", "cupomFiscal.bin" })
                File.Delete(Path.Combine(Pasta, arquivo));
            Iniciar();
        }

        /// <summary>Commands the stand-in has received, one "code parameters" line each.</summary>
        public string[] Comandos()
        {
            return File.Exists(log) ? File.ReadAllLines(log) : new string[0];
        }

        /// <summary>Commands received since a count taken with Comandos().Length.</summary>
        public string[] ComandosDesde(int inicio)
        {
            return Comandos().Skip(inicio).ToArray();
        }

        public void Dispose()
        {
            try { Process.GetProcessById(pid).Kill(); } catch (ArgumentException) { }
            Environment.CurrentDirectory = Path.GetTempPath();
            Directory.Delete(Pasta, true);
        }
    }
}
