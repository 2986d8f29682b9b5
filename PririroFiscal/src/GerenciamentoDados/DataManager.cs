/*
 * Saves fiscal receipts and daily reduction data by queuing one CommandManager per request. The
 * queue runs either on the calling thread or on a background worker, depending on
 * gerenciador.Assincrono. After every enqueue and dequeue the whole queue is written to
 * CommandManagers.bin with BinaryFormatter, and the constructor reloads it, so commands not yet
 * executed survive a restart. The worker peeks, executes and only then dequeues, so a command that
 * throws stays at the head and is retried on the next wake-up. Error and ExcecaoS record the last
 * failure; Dispose stops the worker by clearing active and waking it.
 */
using System;
using System.Data;
using System.Threading;
using System.Collections;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;

using Pririro.Fiscal.ECF;
using Pririro.Fiscal.ECF.Informacoes;
using Pririro.Fiscal.ECF.CupomFiscal;

namespace Pririro.Fiscal.GerenciamentoDados
{
	internal sealed class DataManager : IDisposable
	{
		/// <summary>
		/// Queue wrapper that rewrites its whole contents to disk on each change. lock(commands)
		/// keeps a file write from interleaving with Enqueue or Dequeue.
		/// </summary>
		[Serializable]
        public class FilaCommands : ISerializable
		{
            internal const string COMMAND_MANAGERS_FILE = "CommandManagers.bin";
            private Queue commands;
			
			internal FilaCommands()
			{
				commands = new Queue();
			}

			/// <summary>
			/// Used by the formatter when loading the file; it restores the Queue from the
			/// "commands" entry that GetObjectData writes.
			/// </summary>
			internal FilaCommands(SerializationInfo info, StreamingContext context)
			{
				commands = new Queue();
				commands = (Queue)info.GetValue("commands", commands.GetType());
			}

			/// <summary>
			/// Removes the head and rewrites the file so the saved queue no longer holds it.
			/// Queue.Dequeue throws InvalidOperationException when the queue is empty.
			/// </summary>
			public CommandManager Dequeue()
			{			
				lock(commands)
				{
					CommandManager temp = (CommandManager)commands.Dequeue();
					SerializarCommandManager();
					return temp;
				}
			}

            public void Enqueue(CommandManager command)
			{
				lock(commands)
				{
					commands.Enqueue(command);
					SerializarCommandManager();
				}
			}
        
			public void GetObjectData(SerializationInfo info, StreamingContext context)
			{
				info.AddValue("commands", commands);
			}
        
			public CommandManager Peek()
			{
				lock(commands)
				{
					return (CommandManager)commands.Peek();
				}
			}

			internal void SerializarCommandManager()
			{			
				IFormatter formatter = new BinaryFormatter();
				lock(commands)
				{
					// FileMode.Create truncates the previous file, so it holds only the current
					// queue. The relative name resolves against the process's current directory.
					Stream stream = new FileStream(COMMAND_MANAGERS_FILE, FileMode.Create, FileAccess.Write, FileShare.None);
					try
					{
						formatter.Serialize(stream, this);
					}
					finally
					{
						stream.Close();
					}
				}
			}

			internal int Count
			{
				get
				{
					lock(commands)
					{
						return commands.Count;
					}
				}

			}

            /// <summary>
            /// The getter returns null. The setter points every queued CommandManager at the given
            /// manager; the constructor uses it so restored commands refer to the live
            /// GerenciadorDados.
            /// </summary>
            public GerenciadorDados SetarGerenciador
			{
				get
				{
					return null;
				}

				set
				{
					foreach(object o in commands)
						((CommandManager)o).Gerenciador = value;
				}

			}
        
		}

		#region Buffers
		FilaCommands commands;
		bool error;
		GerenciadorDadosException excecao;
		GerenciadorDados gerenciador;
		Thread threadExecute;
		IDbTransaction trans;
		#endregion

		#region Constructors
		public DataManager(GerenciadorDados gerenciador)
		{			
			this.gerenciador = gerenciador;
			Stream stream = null;

			try
			{
				IFormatter formatter = new BinaryFormatter();
				stream = new FileStream("CommandManagers.bin", FileMode.Open, FileAccess.Read, FileShare.Read);
				commands = (FilaCommands)formatter.Deserialize(stream);
				commands.SetarGerenciador = gerenciador;
				stream.Close();
			}
			catch
			{
				// Any exception above, including a missing or unreadable file, ends here: the
				// stream is closed if it was opened, and an empty queue is used instead.
				if(stream != null)
				{
					try
					{
						stream.Close();
					}
					catch
					{
					}
				}
				commands = new FilaCommands();				
			}
		}
		#endregion

		/// <summary>
		/// A new worker starts only if none is alive. The Set afterwards wakes a worker blocked in
		/// WaitOne; since wakeEvent is auto-reset, a Set with no waiter lets the next WaitOne pass
		/// once.
		/// </summary>
		private void CreateThread()
		{
			if(threadExecute == null || !threadExecute.IsAlive)
			{
				threadExecute = new Thread(new ThreadStart(ExecuteThread));
				threadExecute.Start();
			}
			wakeEvent.Set();
		}
		#region IDisposable Members

		public void Dispose()
		{
			if(threadExecute != null)
			{
				active = false;
				wakeEvent.Set();
			}
		}

		#endregion

		/// <summary>
		/// In synchronous mode this runs on the caller and breaks out once the queue is empty or
		/// after the first GerenciadorDadosException. In asynchronous mode it blocks on wakeEvent
		/// instead of leaving.
		/// </summary>
		private void ExecuteThread()
		{
			while(active)
			{
				try
				{
					if(commands.Count > 0)
					{
						// Peek comes before Dequeue, so if ExecuteCommand throws, the command
						// stays queued and on disk.
						commands.Peek().ExecuteCommand();
						commands.Dequeue();
					}
					Error = false;
					ExcecaoS = null;
					// Loops again without waiting while commands remain, so one wake-up drains the
					// whole queue.
					if(commands.Count != 0)
						continue;
					if(gerenciador.Assincrono)
					{						
						wakeEvent.WaitOne();
						continue;
					}
				}
				catch(GerenciadorDadosException e)
				{				
					Error = true;
					ExcecaoS = e;
					if(active == false)
						continue;
					if(gerenciador.Assincrono)
					{						
						wakeEvent.WaitOne();
						continue;
					}
				}
				break;
			}
		}

		/// <summary>
		/// Starts signalled so the first WaitOne in Error or ExcecaoS passes at once.
		/// </summary>
		private ManualResetEvent syncEvent = new ManualResetEvent(true);	
		private bool active = true;
		private AutoResetEvent wakeEvent = new AutoResetEvent(false);
	
		/// <summary>
		/// Differs from UpdateCupom only in passing false instead of true as DBCupom's last
		/// argument.
		/// </summary>
		public void SaveCupom(CupomFiscal cupom)
		{
			DBECF dbEcf = new DBECF(gerenciador);
			DBCupom dbCupom = new DBCupom(gerenciador, dbEcf, cupom, false);
			CommandManager cmd = new CommandManager(gerenciador, dbCupom);
			commands.Enqueue(cmd);
			
			if(gerenciador.Assincrono)
				CreateThread();
			else
				ExecuteThread();
		}

		public void SaveInformacaoDiaria(DadosReducaoZ dadosUltimaReducao)
		{
			DBECF dbEcf = new DBECF(gerenciador);
			DBInfoDiaria dbInfoDiaria = new DBInfoDiaria(gerenciador, dbEcf, dadosUltimaReducao);
			CommandManager cmd = new CommandManager(gerenciador, dbInfoDiaria);
			commands.Enqueue(cmd);

			if(gerenciador.Assincrono)
				CreateThread();
			else
				ExecuteThread();
		}

		public void UpdateCupom(CupomFiscal cupom)
		{
            DBECF dbEcf = new DBECF(gerenciador);
			DBCupom dbCupom = new DBCupom(gerenciador, dbEcf, cupom, true);
			CommandManager cmd = new CommandManager(gerenciador, dbCupom);
			commands.Enqueue(cmd);
            
			if(gerenciador.Assincrono)
				CreateThread();
			else
				ExecuteThread();
		}

		bool Error
		{
			get
			{
				syncEvent.WaitOne();
				return error;
			}

			// Waits for syncEvent, closes it while writing, then reopens it, so readers calling
			// WaitOne block during the write.
			set
			{
				syncEvent.WaitOne();
				syncEvent.Reset();
				error = value;
				syncEvent.Set();
			}

		}

		public GerenciadorDadosException Excecao
		{
			get
			{
				return ExcecaoS;
			}

		}

		/// <summary>
		/// When excecao is null the getter returns without waiting. The setter skips the gate if
		/// either the old or the new value is null, so only replacing one exception with another
		/// goes through syncEvent.
		/// </summary>
		GerenciadorDadosException ExcecaoS
		{
			get
			{
				if(excecao == null)
					return null;
				else
				{
					syncEvent.WaitOne();
					return excecao;
				}
			}

			set
			{
				if(excecao == null || value == null)
				{
					excecao = value;
					return;
				}
				syncEvent.WaitOne();
				syncEvent.Reset();
				excecao = value;
				syncEvent.Set();
			}

		}

		public bool OnError
		{
			get
			{
				return Error;
			}

		}

		public IDbTransaction Transaction
		{
			get
			{
				return trans;
			}

			set
			{
				trans = value;
			}

		}
	}
}
