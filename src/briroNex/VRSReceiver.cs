/*
 * Sends aircraft reports to a Virtual Radar Server over a TCP client connection.
 * addAircraftToQueue turns each Aircraft into bytes with Module1.formatCompressedVRSFromAircraft
 * and queues them. A background thread named VRSReceiverThread dequeues them and writes them in
 * order. connect opens the connection and starts that thread, and disconnect sets
 * shouldCancelThread, joins the thread and closes the client and stream. The ConcurrentQueue lets
 * other threads enqueue while the writer dequeues.
 */
using System;
using System.Collections.Concurrent;
using System.Net.Sockets;
using System.Threading;

namespace briroNex;

internal class VRSReceiver
{
    private bool isServer;
    private string? host;
    private int port;
    private bool hasStarted;
    private int reconnectInterval;

    private bool shouldCancelThread;
    private bool disconnectDetected;

    private TcpClient? client;
    private NetworkStream? stream;

    ConcurrentQueue<byte[]> dataQueue;

    private ThreadStart threadDelegate;
    private Thread? thread;

    public VRSReceiverDisconnectDelegate? disconnectDelegate;

    public VRSReceiver()
    {
        this.isServer = false;
        this.host = null;
        this.port = -1;
        this.hasStarted = false;
        this.reconnectInterval = 100;

        this.client = null;
        this.stream = null;

        dataQueue = new ConcurrentQueue<byte[]>();

        this.threadDelegate = threadMain;
    }

    public bool connect(string host, int port, int clientReconnectInterval)
    {
        // An existing client counts as connected; a thread that ended on a failed write sets
        // client to null, so a later call connects anew.
        if (client != null)
        {
            return true;
        }

        try
        {
            client = new TcpClient(host, port);
            client.NoDelay = true;
            stream = client.GetStream();
            hasStarted = true;

            shouldCancelThread = false;
            disconnectDetected = false;

            thread = new Thread(threadDelegate);
            thread.Name = "VRSReceiverThread";
            thread.Start();
        }
        catch (Exception)
        {
            client?.Close();
            client = null;
            disconnectDetected = true;

            return false;
        }

        return true;
    }

    public bool disconnect()
    {
        // Join waits at most for one 10 ms sleep or the write in progress.
        if (!shouldCancelThread)
        {
            shouldCancelThread = true;
            thread?.Join();
        }

        disconnectDetected = true;

        client?.Close();
        client = null;

        stream?.Close();
        stream = null;

        return true;
    }

    public bool isConnected()
    {
        return hasStarted;
    }

    public void clearQueue()
    {
        while (!dataQueue.IsEmpty)
        {
            dataQueue.TryDequeue(out _);
        }
    }

    public void addAircraftToQueue(Aircraft? aircraft)
    {
        // Reports are dropped before the first connect and after any disconnect, so the queue does
        // not grow while no writer runs.
        if (aircraft == null || !hasStarted || disconnectDetected)
        {
            return;
        }

        byte[]? data = Module1.formatCompressedVRSFromAircraft(aircraft);
        // A null from the formatter means there is nothing to send for this aircraft.
        if (data != null)
        {
            dataQueue.Enqueue(data);
        }
    }

    /// <summary>
    /// Writes the queued messages in order until disconnect cancels it. A failed write means
    /// Virtual Radar Server is gone: the client is closed so that connect connects again, and the
    /// disconnect is reported. What is left queued is dropped.
    /// </summary>
    private void threadMain()
    {
        while (!shouldCancelThread)
        {
            if (!dataQueue.TryDequeue(out byte[]? data))
            {
                // Polls every 10 ms while the queue is empty.
                Thread.Sleep(10);
                continue;
            }

            try
            {
                stream!.Write(data, 0, data.Length);
            }
            catch (Exception)
            {
                disconnectDetected = true;
                client?.Close();
                client = null;
                sendDisconnectMessage();
                break;
            }
        }

        clearQueue();
    }

    public void sendDisconnectMessage()
    {
        if (this.disconnectDelegate != null)
        {
            this.disconnectDelegate();
        }
    }
}
